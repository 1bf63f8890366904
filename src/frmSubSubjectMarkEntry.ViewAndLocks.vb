' Runs the sub-subject mark-entry grid. It checks typed marks against the maximum mark, works out
' the percentage and grade from the grade master, decides whether the current user may open the
' selected assessment, and loads students with any saved marks. Control runs from isValidView
' through isLocked's lock checks to view, which resolves entry ids in getIds and then fills the
' grid according to the part. Form-level state is shared across these methods: dt holds the grade
' rows loaded by getGrade, the trial ids are refreshed before each query that uses them, and
' valueChanged and flagDelete record edits and whether a view is loaded. setGrade filters dt, so
' it depends on getGrade having run just before it.
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Reporting.WinForms

Partial Public Class frmSubSubjectMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for the grid's editing textbox (sender, late-bound). An empty text clears the mark,
    ''' percentage and grade cells, and "." clears only the derived cells. For Part 1, a non-zero
    ''' mark within the maximum becomes a rounded percentage that picks a grade band. For example,
    ''' 18 out of a maximum of 25 gives 72, and the grade is the row whose band contains 72. For
    ''' other parts with entry method "M", the mark itself is looked up as a grade point.
    ''' </summary>
    Private Sub dgvTxbx_CheckMaxMark(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The flag is reset here, so only the first change after a right click is ignored.
            If MouseRightClick = True Then
                MouseRightClick = False
                Exit Sub
            End If

            ' The texts "P" and "A" skip all mark handling and leave valueChanged untouched.
            If sender.text <> "P" And sender.text <> "A" Then
                valueChanged = True
                Dim percent As Decimal
                Select Case sender.text
                    Case ""
                        dgvTrialMarkEntry.CurrentRow.Cells(cxMark).Value = vbNullString
                        dgvTrialMarkEntry.CurrentRow.Cells(cxPercentage).Value = vbNullString
                        dgvTrialMarkEntry.CurrentRow.Cells(cxGrade).Value = vbNullString
                        dgvTrialMarkEntry.CurrentRow.Cells(cxGradeId).Value = vbNullString
                    Case "." 'to enter decimals in marklist press  .. goes to next cell as text property is cleared in checkDot

                        ' The mark cell is kept here, unlike the empty case, so a decimal can
                        ' still be typed after the dot.
                        dgvTrialMarkEntry.CurrentRow.Cells(cxPercentage).Value = vbNullString
                        dgvTrialMarkEntry.CurrentRow.Cells(cxGrade).Value = vbNullString
                        dgvTrialMarkEntry.CurrentRow.Cells(cxGradeId).Value = vbNullString
                    Case Else

                        ' Val gives 0 for text that does not start with a number. So "x" is
                        ' treated as a zero mark, while "12abc" counts as 12.
                        If Val(sender.text) = 0 Then 'zero marks
                            percent = 0
                            dgvTrialMarkEntry.CurrentRow.Cells(cxPercentage).Value = percent
                            setGrade(percent)
                        Else
                            ' Both sides go through Val. An empty or non-numeric maximum counts as
                            ' 0, so any positive mark fails this test.
                            If Val(sender.text) <= Val(txtMaxMark.Text) Then
                                If cboPart.Tag = gcnstPart1Id Then 'Part&&part1
                                    ' Worked example: 18 / 25 * 100 = 72, which ourRound then
                                    ' rounds before it is shown and graded.
                                    percent = (Val(sender.text) / Val(txtMaxMark.Text)) * 100
                                    percent = ourRound(percent)
                                    dgvTrialMarkEntry.CurrentRow.Cells(cxPercentage).Value = percent
                                    setGrade(percent)
                                ElseIf entryMethod = "M" Then ' part2 and markEntry
                                    ' The text is converted to Decimal for setGrade, which rounds
                                    ' fractional values up to the next whole grade point. With any
                                    ' other entry method in Part 2, no grade is set.
                                    setGrade(sender.text)
                                End If
                            Else
                                uMsgE("Check Mark")
                                sender.text = ""
                                dgvTrialMarkEntry.CurrentRow.Cells(cxMark).Selected = True
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A lone "." typed into a cell clears the cell value. The existing comment in CheckMaxMark
    ''' relies on this to move to the next cell.
    ''' </summary>
    Private Sub dgvTxbx_CheckDot(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If sender.text = "." Then
                dgvTrialMarkEntry.CurrentCell.Value = ""
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the grade chosen in the grid's combo into the GradeId cell and marks the form as
    ''' changed. Values that are still DataRowView objects, rather than a key, are skipped. Any
    ''' exception here is swallowed without a message.
    ''' </summary>
    Private Sub EditingComboTax_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            With dgvTrialMarkEntry
                If (Not IsNothing(sender.SelectedValue)) AndAlso (Not TypeOf sender.SelectedValue Is DataRowView) Then
                    .CurrentRow.Cells(cxGradeId).Value = sender.SelectedValue
                    valueChanged = True
                End If
            End With

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the grade table through getGrade on every call, then finds a grade. Part 1 uses the
    ''' band where MinPercentage &lt;= percent &lt;= MaxPercentage. Other parts need an exact
    ''' GradePoint match. Only the first matching row is used, and no match leaves the cells as they
    ''' were. A rowno of 0 means the current row, so row 0 can only be set by making it current.
    ''' </summary>
    Private Sub setGrade(ByVal percent As Decimal, Optional ByVal rowno As Integer = 0)

        getGrade()
        Dim arrFind() As Data.DataRow
        If cboPart.Tag = gcnstPart1Id Then 'Part ==Part1
            arrFind = dt.Select("MinPercentage<=" & percent & " AND MaxPercentage>=" & percent)
        Else
            ' Fractions are rounded up and zero is raised to 1. For example, 7.2 becomes 8, 7
            ' stays 7, and 0 becomes 1.
            If percent = 0 Or (percent - Int(percent)) > 0 Then
                percent = Int(percent) + 1
            End If
            arrFind = dt.Select("GradePoint=" & percent)
        End If
        If arrFind.Count > 0 Then
            If rowno <> 0 Then

                dgvTrialMarkEntry.Rows(rowno).Cells(cxGradeId).Value = arrFind(0).Item("GradeId")
                dgvTrialMarkEntry.Rows(rowno).Cells(cxGrade).Value = arrFind(0).Item("GradeName")
            Else
                dgvTrialMarkEntry.CurrentRow.Cells(cxGradeId).Value = arrFind(0).Item("GradeId")
                dgvTrialMarkEntry.CurrentRow.Cells(cxGrade).Value = arrFind(0).Item("GradeName")
            End If

        End If

    End Sub


    ''' <summary>
    ''' Calls getPartId before building the query that reads gradeTypeId. The result replaces the
    ''' form-level dt that setGrade filters. An optional transaction lets this run inside a caller's
    ''' open transaction.
    ''' </summary>
    Private Sub getGrade(Optional ByVal tranObj As OleDbTransaction = Nothing)

        getPartId(tranObj)

        Dim strSql As String = "SELECT GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage  FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & gradeTypeId
        dt = getDataTable(strSql, conSchool, tranObj)

    End Sub
    ''' <summary>
    ''' Checks the selection combos in a fixed order. The first one still holding -99999 gets a
    ''' message and the focus, and the function returns False. Only after all combos pass are the
    ''' lock check and the already-entered check consulted. Those two show their own messages, and
    ''' here the focus only moves to the View button.
    ''' </summary>
    Private Function isValidView() As Boolean

        If (cboCourse.SelectedValue = -99999L) Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf (cboDivision.SelectedValue = -99999L) Then
            uMsgE(" Select Division")
            cboDivision.Focus()
            Return False
        ElseIf (cboPart.SelectedValue = -99999L) Then
            uMsgE(" Select Part")
            cboPart.Focus()
            Return False
        ElseIf (cboSubject.SelectedValue = -99999L) Then
            uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf (cboAssessment.SelectedValue = -99999L) Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf (cboTerm.SelectedValue = -99999L) Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf (cboTrial.SelectedValue = -99999L) Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf (isLocked()) Then
            btnView.Focus()
            Return False
        ElseIf (isAssessmentMarkEntryDone()) Then
            btnView.Focus()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Users whose power id is 1 skip every check. For other users, the four checks run in order
    ''' and stop at the first True. That check resets the form with initSet and shows the same
    ''' message whichever check fired.
    ''' </summary>
    Private Function isLocked() As Boolean

        If (gLoginUserPowerId <> 1) Then
            If (checkMarkEntryAllot()) Then
                initSet()
                uMsgE("User has no power to view this data")
                Return True
            ElseIf (checkMarkEntryLock()) Then
                initSet()
                uMsgE("User has no power to view this data")
                Return True
            ElseIf (checkDatewiseSubsubjectEntryLock()) Then
                initSet()
                uMsgE("User has no power to view this data")
                Return True
            ElseIf checkDatewiseEntryLock() Then
                initSet()
                uMsgE("User has no power to view this data")
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' This only applies when the USA_USER_POWER_SUBJECTS parameter is non-zero. The user is then
    ''' blocked (True) unless a USAUserPowerSubSubject row exists for them with the selected
    ''' subject, sub-subject and division.
    ''' </summary>
    Private Function checkMarkEntryAllot() As Boolean

        If getParams("USA_USER_POWER_SUBJECTS", conReg) <> 0 Then
            If Not isExistingRecord("USAUserPowerSubSubject", "UserId=" & gLoginUserId & " And CourseSubjectId=" & cboSubject.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue & " And DivisionId=" & cboDivision.SelectedValue) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Refreshes courseSubjectTrialId first, because getUserPowerFinal takes it as input. A result
    ''' of "Y" blocks access.
    ''' </summary>
    Private Function checkMarkEntryLock() As Boolean

        getCourseSubjectTrialId()

        If (getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue) = "Y") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Blocks access when a finalised sub-subject lock exists for this trial, division and
    ''' sub-subject with a LockDate on or before the server date. The date is written as MM/dd/yyyy
    ''' in the invariant culture between # marks, which is the Access date literal form.
    ''' ExecuteScalar returns Nothing when no row matches, so the entry stays open.
    ''' </summary>
    Private Function checkDatewiseSubsubjectEntryLock() As Boolean

        Dim strSql As String = ""
        getCourseSubjectTrialId()
        strSql =
            "Select USAUserPowerFinalSubSubject.FinalSubSubjectId
                    From USAUserPowerFinal INNER Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    Where (((USAUserPowerFinalSubSubject.Finalised) = 'Y') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And ((USAUserPowerFinalSubSubject.SubSubjectId) = " & cboSubSubject.SelectedValue & ") And USAUserPowerFinalSubSubject.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"
        Dim cmd As OleDbCommand = New OleDbCommand(strSql, conSchool)
        If cmd.ExecuteScalar IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Looks at finalised subject-level locks for this trial and division whose LockDate has been
    ''' reached. The left join keeps locks that have no sub-subject rows. The loop returns on its
    ''' first row, so that row alone decides: a null FinalSubSubjectId means locked, otherwise open.
    ''' The local dt hides the form-level grade table inside this function.
    ''' </summary>
    Private Function checkDatewiseEntryLock() As Boolean

        Dim dt As New DataTable
        getCourseSubjectTrialId()

        dt = getDataTable("Select USAUserPowerFinal.FinalId,USAUserPowerFinalSubSubject.FinalSubSubjectId
                           From USAUserPowerFinal Left Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    Where (((USAUserPowerFinal.Finalised) = 'Y') And ((USAUserPowerFinal.LockDate) Is Not Null) And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ")And USAUserPowerFinal.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )", conSchool)
        If dt.Rows.Count > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                If IsDBNull(dt.Rows(i).Item("FinalSubSubjectId")) Then
                    Return True
                Else
                    Return False
                End If
            Next
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Sets the three entry ids to -1 first, so no id from an earlier selection survives. A -1
    ''' after the call means no matching row was found. trialEntryId is found only when subject and
    ''' sub-subject entry rows both exist for the current trial ids. SubSubjectTrialEntryById is
    ''' looked up only once a sub-subject entry id has been found, and it must also match the
    ''' selected division.
    ''' </summary>
    Private Sub getIds(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim strSql As String

        Dim cmdFind As OleDbCommand = New OleDbCommand

        trialEntryId = -1
        SubSubjectTrialEntryById = -1
        SubSubjectTrialEntryId = -1
        getCourseSubjectTrialId(tranObj)

        strSql = "Select USATrialMarkEntry.TrialEntryId" & vbCrLf &
                 "FROM ((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId" & vbCrLf &
                 "WHERE (((USACourseSubSubjectTrial.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & courseSubjectTrialId & "))"
        ' OleDb commands must be given the transaction when their connection has one pending.
        ' Every query here therefore picks its constructor by tranObj.
        If (tranObj Is Nothing) Then
            cmdFind = New OleDbCommand(strSql, conSchool)
        Else
            cmdFind = New OleDbCommand(strSql, conSchool, tranObj)
        End If
        If (cmdFind.ExecuteScalar()) IsNot Nothing Then
            trialEntryId = cmdFind.ExecuteScalar()
        End If

        getCourseSubSubjectTrialId(tranObj)
        strSql = "SELECT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId" & vbCrLf & _
                 "FROM USASubSubjectTrialMarkEntry" & vbCrLf & _
                 "WHERE USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId=" & courseSubSubjectTrialId

        If (tranObj Is Nothing) Then
            cmdFind = New OleDbCommand(strSql, conSchool)
        Else
            cmdFind = New OleDbCommand(strSql, conSchool, tranObj)
        End If
        If (cmdFind.ExecuteScalar()) IsNot Nothing Then

            SubSubjectTrialEntryId = cmdFind.ExecuteScalar()

            strSql = "Select USASubSubjectTrialEntryBy.SubSubjectTrialEntryById " &
                     "FROM USASubSubjectTrialEntryBy " &
                     "WHERE USASubSubjectTrialEntryBy.SubSubjectTrialEntryId=" & SubSubjectTrialEntryId &
                     " And USASubSubjectTrialEntryBy.DivisionId=" & cboDivision.SelectedValue

            If (tranObj Is Nothing) Then
                cmdFind = New OleDbCommand(strSql, conSchool)
            Else
                cmdFind = New OleDbCommand(strSql, conSchool, tranObj)
            End If
            If (cmdFind.ExecuteScalar()) IsNot Nothing Then

                SubSubjectTrialEntryById = cmdFind.ExecuteScalar()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the student list for the selected course and division with blank placeholder columns,
    ''' then copies in saved marks by AdmissionNo. If there are no students, or the sub-subject
    ''' trial row is missing, the form is reset with a message. When saved rows exist, the entry
    ''' date, teacher and checker are taken from the first of them. A completed load sets flagDelete
    ''' to 1 and clears valueChanged, so the freshly loaded grid counts as unchanged.
    ''' </summary>
    Private Sub view(Optional ByVal tranObj As OleDbTransaction = Nothing)
        Dim strSql, CourseSubjectTrial As String

        Dim dtStudents As New DataTable
        Dim dtTrial As New DataTable
        Dim dtV As New DataTable
        getPartId(tranObj)
        getIds(tranObj)

        strSql = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual,'' AS Attendance,'' AS Mark,'' AS Percentage,'' AS Grade,'' AS GradeId,'' AS SubSubjectTrialEntryDetId " &
                 "FROM Students  WHERE Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID=" & cboDivision.SelectedValue
        If chkAvoidStudents.Checked Then
            ' Joining False into the string writes the word False, which Access SQL reads as a
            ' Boolean literal.
            strSql = strSql & " AND TerminationStatus=" & False
        End If
        strSql = strSql & " ORDER BY ClassNo,Name "
        If (tranObj Is Nothing) Then
            dtStudents = getDataTable(strSql, conSchool)
        Else
            dtStudents = getDataTable(strSql, conSchool, tranObj)
        End If

        ' IIf and IsNull turn null marks and percentages into empty strings, so they match the
        ' string placeholder columns. The RIGHT JOIN keeps mark rows that have no grade, in which
        ' case GradeName comes back null.
        strSql = "SELECT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId, USASubSubjectTrialEntryBy.SubSubjectTrialEntryById, USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialEntryBy.EntryDate, USASubSubjectTrialEntryBy.StaffId,CheckStaffId,USASubSubjectTrialMarkEntryDet.AdmissionNo, CStr(IIf(IsNull([USASubSubjectTrialMarkEntryDet].[Mark]),"""",[USASubSubjectTrialMarkEntryDet].[Mark])) AS Mark, CStr(IIf(IsNull([USASubSubjectTrialMarkEntryDet].[MarkInPer]),"""",[USASubSubjectTrialMarkEntryDet].[MarkInPer])) AS MarkPercentage, USASubSubjectTrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USASubSubjectTrialMarkEntryDet.Attendance" & vbCrLf &
                 "FROM (USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) INNER JOIN (USAGradeMaster RIGHT JOIN USASubSubjectTrialMarkEntryDet ON USAGradeMaster.GradeId = USASubSubjectTrialMarkEntryDet.GradeId) ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId" & vbCrLf &
                 "WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & "));" & vbCrLf
        CourseSubjectTrial = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId" & vbCrLf &
                             "FROM USACourseSubSubjectTrial WHERE (((USACourseSubSubjectTrial.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & "))"

        If (tranObj Is Nothing) Then
            dtTrial = getDataTable(CourseSubjectTrial, conSchool)
        Else
            dtTrial = getDataTable(CourseSubjectTrial, conSchool, tranObj)
        End If
        If (tranObj Is Nothing) Then
            dtV = getDataTable(strSql, conSchool)
        Else
            dtV = getDataTable(strSql, conSchool, tranObj)
        End If
        If dtStudents.Rows.Count > 0 Then
            If dtTrial.Rows.Count > 0 Then
                If (dtV.Rows.Count > 0) Then

                    Dim drAry() As Data.DataRow
                    For ctr As Integer = 0 To (dtStudents.Rows.Count - 1)
                        ' AdmissionNo is joined into the filter without quotes, so the match is a
                        ' numeric comparison. Only the first matching saved row is used.
                        drAry = dtV.Select("AdmissionNo=" & dtStudents.Rows(ctr).Item("AdmissionNo"))
                        If drAry.Count > 0 Then
                            dtStudents.Rows(ctr).Item("Attendance") = drAry(0).Item("Attendance")
                            dtStudents.Rows(ctr).Item("Mark") = drAry(0).Item("Mark")
                            dtStudents.Rows(ctr).Item("Percentage") = drAry(0).Item("MarkPercentage")
                            dtStudents.Rows(ctr).Item("Grade") = drAry(0).Item("GradeName")
                            dtStudents.Rows(ctr).Item("GradeId") = drAry(0).Item("GradeId")
                            dtStudents.Rows(ctr).Item("SubSubjectTrialEntryDetId") = drAry(0).Item("SubSubjectTrialEntryDetId")
                        End If
                    Next
                    ' All saved rows share the entry header, so the first row supplies the date
                    ' and staff.
                    dtpDate.Value = dtV.Rows(0).Item("EntryDate")
                    If dtV.Rows(0).Item("StaffId") Is DBNull.Value Then
                        ' No staff is recorded here, so the teacher combo is set to -99999, the
                        ' same value isValidView treats as unselected.
                        cboTeacher.SelectedValue = -99999
                    Else
                        cboTeacher.SelectedValue = dtV.Rows(0).Item("StaffId")
                    End If
                    If dtV.Rows(0).Item("CheckStaffId") Is DBNull.Value Then
                        cboCheckedBy.SelectedValue = -99999
                    Else
                        cboCheckedBy.SelectedValue = dtV.Rows(0).Item("CheckStaffId")
                    End If

                End If
                ' Part 1 fills through fillGrid, and every other part through fillGridMarkEntry.
                If cboPart.Tag = gcnstPart1Id Then 'Part&&Part1
                    fillGrid(dtStudents)
                Else
                    fillGridMarkEntry(dtStudents)
                End If
                flagDelete = 1
                valueChanged = False
            Else
                initSet()
                uMsgE("No data for specified condition")
                btnView.Focus()
            End If
        Else
            initSet()
            uMsgE("No data for specified condition")
            btnView.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Paints a row with alternating white and light grey by the parity of its index, and ignores
    ''' -1. Once a view is loaded (flagDelete non-zero), the attendance, mark and description cells
    ''' are overpainted with a peach tint. Description gets a purple tint when the student is in
    ''' htdesList. Grade is also tinted when the entry method is "G". The base colour has to be set
    ''' first so that these overrides win.
    ''' </summary>
    Private Sub SetRowDefaultColor(ByVal rowIndex As Integer)

        With dgvTrialMarkEntry

            If rowIndex <> -1 Then

                If rowIndex Mod 2 = 0 Then
                    .Rows(rowIndex).Cells(cxClassNo).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(cxName).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(cxAttendance).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(cxGrade).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(cxMark).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(cxPercentage).Style.BackColor = Color.White
                    .Rows(rowIndex).Cells(cxDescription).Style.BackColor = Color.White
                Else
                    .Rows(rowIndex).Cells(cxClassNo).Style.BackColor = Color.FromArgb(234, 239, 238)
                    .Rows(rowIndex).Cells(cxName).Style.BackColor = Color.FromArgb(234, 239, 238)
                    .Rows(rowIndex).Cells(cxAttendance).Style.BackColor = Color.FromArgb(234, 239, 238)
                    .Rows(rowIndex).Cells(cxGrade).Style.BackColor = Color.FromArgb(234, 239, 238)
                    .Rows(rowIndex).Cells(cxMark).Style.BackColor = Color.FromArgb(234, 239, 238)
                    .Rows(rowIndex).Cells(cxPercentage).Style.BackColor = Color.FromArgb(234, 239, 238)
                    .Rows(rowIndex).Cells(cxDescription).Style.BackColor = Color.FromArgb(234, 239, 238)
                End If

                If Not flagDelete = 0 Then
                    .Rows(rowIndex).Cells(cxAttendance).Style.BackColor = Color.FromArgb(251, 240, 230)
                    .Rows(rowIndex).Cells(cxMark).Style.BackColor = Color.FromArgb(251, 240, 230)
                    .Rows(rowIndex).Cells(cxDescription).Style.BackColor = Color.FromArgb(251, 240, 230)

                    ' The admission number is converted to Long before the htdesList lookup, so
                    ' the lookup depends on the keys being stored as Long.
                    Dim StudentId As Long = .Rows(rowIndex).Cells(cxAdmissionNo).Value
                    If htdesList.Contains(StudentId) Then
                        .Rows(rowIndex).Cells(cxDescription).Style.BackColor = Color.FromArgb(185, 173, 220)
                    End If

                    If entryMethod = "G" Then
                        .Rows(rowIndex).Cells(cxGrade).Style.BackColor = Color.FromArgb(251, 240, 230)
                    End If
                End If


            End If

        End With

    End Sub

End Class
