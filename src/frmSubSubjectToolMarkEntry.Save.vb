' Recalculates each student row's total, percentage and grade from the mark grid, checks whether a
' save may go ahead, and writes the marks inside one OleDbTransaction. calculateGrandTotal runs
' while marks are edited, and the isValid…/check… functions gate the save. save then looks up or
' creates the header entry before calling the By and Det writers, so those rows always have a
' SubSubjectTrialEntryId. After that it resets upload status and, for users whose
' gLoginUserPowerId is not 1, updates the finalisation flags. The methods share form fields such
' as colIndex, entryMethod, SubSubjectTrialEntryId, userPowerLock, existConvert, dt and ht.
Imports System.Data.OleDb
Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' total is the new value of the cell being edited, passed in because the grid cell may not
    ''' hold it yet; it seeds the sum, and column ColNo is skipped in the loop. Columns 5 to
    ''' colIndex hold marks, and colIndex+1 to colIndex+4 receive the total, the percentage, the
    ''' grade id and the grade name. Example: total=7, other marks 8 and 5, giving sum 20; if row
    ''' 1's total cell is 40, the percentage is 50.
    ''' </summary>
    Private Sub calculateGrandTotal(ByVal total As Decimal, ByVal valNothing As Boolean, Optional ByVal Rowno As Integer = 9999, Optional ByVal ColNo As Integer = 9999)
        Dim sum As Decimal = 0
        Dim percentage As Decimal = 0
        Dim dtGrade As New DataTable
        Dim valueFlag As Integer = 0
        Dim foundRow() As DataRow

        sum = total
        With dgvSubSubjectToolMarkEntry
            ' 9999 is the "not given" sentinel, so callers that omit the row or column get the
            ' grid's current row and cell.
            If Rowno = 9999 Then Rowno = .CurrentRow.Index
            If ColNo = 9999 Then ColNo = .CurrentCell.ColumnIndex


            ' Only Part 1 adds the other mark cells; for any other part the sum stays equal to
            ' total.
            If cboPart.Tag = gcnstPart1Id Then
                For i As Integer = 5 To colIndex
                    If IsDBNull(.Rows(Rowno).Cells(i).Value) = False And Not .Rows(Rowno).Cells(i).Value Is Nothing Then
                        ' Blank and DBNull cells are ignored; valueFlag records that at least one
                        ' other mark exists.
                        If .Rows(Rowno).Cells(i).Value.ToString <> "" AndAlso i <> ColNo Then
                            sum = sum + Val(.Rows(Rowno).Cells(i).Value)
                            valueFlag = 1
                        End If
                    End If
                Next
            End If

            valueChanged = True
            ' When no other mark exists and the edited cell was cleared, the four result cells are
            ' blanked instead of showing a total of 0 and a grade.
            If valueFlag = 0 And valNothing = True Then '-------Value Empty
                .Rows(Rowno).Cells(colIndex + 1).Value = Nothing
                .Rows(Rowno).Cells(colIndex + 2).Value = Nothing
                .Rows(Rowno).Cells(colIndex + 3).Value = Nothing
                .Rows(Rowno).Cells(colIndex + 4).Value = Nothing
            Else
                If cboPart.Tag = gcnstPart1Id Then
                    .Rows(Rowno).Cells(colIndex + 1).Value = sum
                    If sum <> 0 Then
                        ' Row 1's total column holds the denominator (the maximum marks) for every
                        ' student row.
                        percentage = (sum / .Rows(1).Cells(colIndex + 1).Value) * 100
                    Else
                        percentage = 0
                    End If
                    percentage = ourRound(percentage)
                    .Rows(Rowno).Cells(colIndex + 2).Value = percentage
                    ' Grade bands are inclusive on both ends; the percentage is concatenated into
                    ' the DataTable.Select filter, so the rounded value decides the band.
                    foundRow = getGrade(Nothing).Select("MinPercentage<=" & percentage & " And MaxPercentage>=" & percentage)
                End If

                ' If no band matches, the grade id and name cells keep whatever they held before.
                If foundRow.Count > 0 Then
                    .Rows(Rowno).Cells(colIndex + 3).Value = foundRow(0).Item("GradeId")
                    .Rows(Rowno).Cells(colIndex + 4).Value = foundRow(0).Item("GradeName")
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' A True result from isValidTool blocks the save and resets the form through initSet. A
    ''' missing date or a True from isLocked also blocks it.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If isValidTool() = True Then
            Call initSet()
            btnSave.Focus()
            Return False
        End If

        If String.IsNullOrWhiteSpace(CStr(dtpDate.Value)) = True Then
            Call uMsgE(" Select Date")
            dtpDate.Focus()
            Return False
        End If

        If isLocked() = True Then btnSave.Focus() : Return False
        Return True
    End Function

    ''' <summary>
    ''' Rows from index 2 onward are student rows. The first row marked absent ("A"), or in "M" mode
    ''' the first row with a filled total cell, counts as data to save. The "No data to save"
    ''' message is shown only when dataExistCheck is 1; any other value returns False silently, so
    ''' callers can probe for data without a message.
    ''' </summary>
    Private Function isValidEntry(ByVal dataExistCheck As Integer) As Boolean
        With dgvSubSubjectToolMarkEntry
            For i As Integer = 2 To .Rows.Count - 1
                If .Rows(i).Cells(cxAttendance).Value = "A" Then Return True
                If entryMethod = "M" Then
                    If .Rows(i).Cells(colIndex + 1).Value IsNot Nothing Then Return True
                End If
            Next
        End With
        If dataExistCheck = 1 Then
            Call uMsgE("No data to save")
            btnSave.Focus()
            Return False
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' In "M" mode, scans every mark column of each present ("P") student for a Nothing or DBNull
    ''' value and asks the user whether to continue. Absent students and other entry methods are
    ''' never prompted, and the function then returns True.
    ''' </summary>
    Private Function isAllDataEntered() As Boolean
        Dim result As Object
        Dim indexCol As Integer = 0
        Dim indexRow As Integer
        With dgvSubSubjectToolMarkEntry
            ' The row that is current before the scan, so its colour can be restored if focus
            ' moves.
            indexRow = .CurrentCell.RowIndex
            For RowIndex As Integer = 2 To .Rows.Count - 1
                For mainColIndex As Integer = 5 To colIndex
                    If (entryMethod = "M" And .Rows(RowIndex).Cells(cxAttendance).Value = "P") Then
                        If .Rows(RowIndex).Cells(mainColIndex).Value Is Nothing Then
                            indexCol = mainColIndex
                            result = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                        ElseIf (IsDBNull(.Rows(RowIndex).Cells(mainColIndex).Value) = True) Then
                            indexCol = mainColIndex
                            result = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Confirm " & cnstFormCaption & " Replace ")
                        End If
                    End If
                    ' result keeps the first answer, so the first prompt decides the outcome: Yes
                    ' accepts all remaining gaps, No stops at that gap.
                    If result = MsgBoxResult.Yes Then
                        Return True
                    ElseIf result = MsgBoxResult.No Then
                        .ClearSelection()
                        ' On No, the missing cell becomes current and selected. The old row's
                        ' colour is reset before the new row is highlighted.
                        .CurrentCell = .Rows(RowIndex).Cells(indexCol)
                        .CurrentCell.Selected = True
                        .Focus()
                        Call SetRowDefaultColor(indexRow)
                        Call SetSelectionColor(RowIndex)

                        Return False
                    End If
                Next
            Next
            Return True
        End With
    End Function

    ''' <summary>
    ''' Blocks the save, export or import once SubSubjectAssessmentMarkEntryDone reports the entry
    ''' as finished. isImport picks the message: 0 for save, 1 for export, anything else for import.
    ''' The form is reset through initSet before returning False.
    ''' </summary>
    Private Function checkMarkEntryDone(Optional ByVal isImport As Integer = 0) As Boolean
        If SubSubjectAssessmentMarkEntryDone() = True Then
            If isImport = 0 Then
                Call uMsgE("Cannot Save; Sub Subject Mark entry already done")
            ElseIf isImport = 1 Then
                Call uMsgE("Cannot Export; Sub Subject Mark entry already done")
            Else
                Call uMsgE("Cannot Import; Sub Subject Mark entry already done")
            End If
            Call initSet()
            btnSave.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' For Part 1, looks for existing trial mark entry rows matching the selected subject, term,
    ''' division, trial, part and assessment. A match sets existConvert, shows the details through
    ''' viewDetails and returns False. For other parts existConvert stays False and the function
    ''' returns False, the default value of a Boolean function.
    ''' </summary>
    Private Function delConversionChecking() As Boolean
        Dim cmdDel As New OleDbCommand
        Dim strSQL As String

        existConvert = False

        If cboPart.Tag = gcnstPart1Id Then
            Dim dt As New DataTable
            dt = getDataTable("SELECT USATrialMarkEntry.TrialEntryId, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TrialId, USACourseSubject.CoursePartId, USACourseSubjectAssessment.CourseSubjectAssessmentId" & vbCrLf &
                              "                        FROM USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf &
                              "                        WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubject.CoursePartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubjectAssessment.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))", conSchool, Nothing)
            If dt.Rows.Count > 0 Then existConvert = True

            If existConvert = True Then
                viewDetails(Nothing)
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Every command uses tranObj, so the header, By and Det rows, the upload reset and the
    ''' finalisation updates commit or roll back together with the caller's transaction.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)
        Dim SQL As String
        userPowerLock = String.Empty

        ' getIds must run first; the ids it sets are used by every query below.
        getIds(tranObj)
        ' -1 means no header is known yet. An existing header for the same CourseSubSubjectTrialId
        ' and term is reused, so the same pair never gets a second header; otherwise a new id is
        ' taken and the header row is inserted.
        If SubSubjectTrialEntryId = -1 Then
            SQL = "SELECT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId" & vbCrLf &
                    "                        FROM USASubSubjectTrialMarkEntry" & vbCrLf &
                    "                        WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & CourseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
            dt = getDataTable(SQL, conSchool, tranObj)

            If dt.Rows.Count > 0 Then
                SubSubjectTrialEntryId = dt.Rows(0)("SubSubjectTrialEntryId")
            Else
                SubSubjectTrialEntryId = getNewId("SubSubjectTrialEntryId", "USASubSubjectTrialMarkEntry", conSchool, tranObj)
                Call saveSubSubjectTrialMarkEntry(tranObj)
            End If
        End If

        Call saveSubSubjectTrialMarkEntryBy(tranObj)
        Call saveSubSubjectTrialMarkEntryDet(tranObj)

        ' status 1 means uploaded marks for this selection are flagged back to "N" after the
        ' change.
        If status = 1 Then Call UpdtUploadMark(tranObj)

        If gLoginUserPowerId <> 1 Then
            ' A "T" from getUserPowerFinal leads to updateUserPowerFinal; userPowerLock may be set
            ' to "T" again by the checks below.
            userPowerLock = getUserPowerFinal(courseSubjectTrialId, CLng(cboSubject.SelectedValue), CLng(cboDivision.SelectedValue), tranObj)
            If userPowerLock = "T" Then
                Call updateUserPowerFinal(courseSubjectTrialId, CLng(cboSubject.SelectedValue), CLng(cboDivision.SelectedValue), tranObj)
            End If

            ' A sub-subject finalisation row still at 'T' whose LockDate is on or before the
            ' server date sets the lock flag. The date is written as MM/dd/yyyy with the invariant
            ' culture inside # delimiters, so the literal does not depend on the machine's
            ' regional settings.
            SQL = "Select USAUserPowerFinalSubSubject.FinalSubSubjectId" & vbCrLf & _
                "                    From USAUserPowerFinal INNER Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId" & vbCrLf & _
                "                    Where (((USAUserPowerFinalSubSubject.Finalised) = 'T') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And ((USAUserPowerFinalSubSubject.SubSubjectId) = " & cboSubSubject.SelectedValue & ") And USAUserPowerFinalSubSubject.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"
            If New OleDbCommand(SQL, conSchool, tranObj).ExecuteScalar IsNot Nothing Then
                userPowerLock = "T"
            End If

            ' Sub-subject finalisation rows for this division, trial and sub subject whose lock
            ' date has passed are marked 'Y'.
            SQL = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId SET USAUserPowerFinalSubSubject.Finalised = 'Y'" & vbCrLf & _
                 "                         Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  And (USAUserPowerFinalSubSubject.SubSubjectId = " & cboSubSubject.SelectedValue & ") And USAUserPowerFinalSubSubject.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
            Call New OleDbCommand(SQL, conSchool, tranObj).ExecuteNonQuery()

            ' The parent USAUserPowerFinal row becomes 'Y' only when none of its sub-subject rows
            ' remain other than 'Y'. The parent's own LockDate must also have passed.
            If isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) = False Then
                SQL = " UPDATE   USAUserPowerFinal" & vbCrLf & _
                        "                                    SET   Finalised = 'Y' " & vbCrLf & _
                        "                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                Call New OleDbCommand(SQL, conSchool, tranObj).ExecuteNonQuery()
            End If

            ' The LEFT JOIN finds a parent row still at 'T' even when it has no sub-subject rows.
            SQL = "Select USAUserPowerFinal.FinalId" & vbCrLf & _
                "                    From USAUserPowerFinal Left Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId" & vbCrLf & _
                "                    Where (((USAUserPowerFinal.Finalised) = 'T') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"
            If New OleDbCommand(SQL, conSchool, tranObj).ExecuteScalar IsNot Nothing Then
                userPowerLock = "T"
            End If

            ' Tool finalisation rows are marked 'Y' whenever the parent's lock date has passed,
            ' without any sub-subject condition.
            SQL = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId SET USAUserPowerFinalTool.Finalised = 'Y'" & vbCrLf & _
                    "                         Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
            Call New OleDbCommand(SQL, conSchool, tranObj).ExecuteNonQuery()

            ' The parent row is set to 'Y' only when both its option rows and its sub-subject rows
            ' are all 'Y'.
            If isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalOption.Finalised <> 'Y')", tranObj) = False Then
                If isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId", " (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) = False Then
                    SQL = " UPDATE   USAUserPowerFinal" & vbCrLf & _
                        "                                    SET   Finalised = 'Y' " & vbCrLf & _
                        "                                    Where (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    Call New OleDbCommand(SQL, conSchool, tranObj).ExecuteNonQuery()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets UploadStatus to "N" for the selected division, subject, term and trial. The sub-subject
    ''' filter is added only when the selection is not the -99999 sentinel, so that value resets
    ''' every sub subject.
    ''' </summary>
    Private Sub UpdtUploadMark(ByVal tranObj As OleDbTransaction)
        Dim SQLSubSubject As String = "AND 1=1"

        Dim cmd As New OleDbCommand
        If cboSubSubject.SelectedValue <> -99999L Then
            SQLSubSubject = SQLSubSubject & "AND ((USAUploadMark.SubSubjectId)= " & cboSubSubject.SelectedValue & " )"
        End If

        Dim SQL As String = "UPDATE USAUploadMark SET USAUploadMark.UploadStatus = ""N"" WHERE (((USAUploadMark.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") " & SQLSubSubject & ")"
        cmd = New OleDbCommand(SQL, conSchool, tranObj)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Inserts the header row through saveRecords from a column-to-value Hashtable. The shared ht
    ''' field is replaced on each call, so no values from an earlier save remain in it.
    ''' </summary>
    Private Sub saveSubSubjectTrialMarkEntry(ByVal tranObj As OleDbTransaction)
        ht = New Hashtable
        ht.Add("SubSubjectTrialEntryId", SubSubjectTrialEntryId)
        ht.Add("CourseSubSubjectTrialId", CourseSubSubjectTrialId)
        ht.Add("CourseSubjectId", cboSubject.SelectedValue)
        ht.Add("TermId", cboTerm.SelectedValue)
        saveRecords("USASubSubjectTrialMarkEntry", ht, "", conSchool, tranObj)
    End Sub
End Class
