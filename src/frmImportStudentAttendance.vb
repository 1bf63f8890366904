' Summarises recorded daily attendance into per-term totals. For a chosen course or division, term
' and trial, it counts the attendance dates between two picker dates and writes one
' USAAttendanceMaster row per division and one USAAttendanceDet row per active student. Five
' cascading combo boxes supply the selection, and each fill method reads the values of the combos
' above it. btnImport_Click validates through isValidImport, opens a transaction on conSchool and
' passes it to ImportMaster, which calls ImportDetails once per division. Both import methods
' share the form-level Hashtable ht as the column/value set given to saveRecords, so ht must be
' empty whenever either one starts adding keys.
Imports eSSOnline.mdlGeneral
Imports eSSOnline.mdlDatabase
Imports eSSOnline.mdlForm
Imports eSSOnline.mdlConnection
Imports eSSOnline.mdlCombo
Imports eSSOnline.mdlMsgBox
Imports eSSOnline.mdlStart
Imports System.Data.OleDb

Public Class frmImportStudentAttendance
    ''' <summary>
    ''' Column-name to value map handed to saveRecords for both master and detail rows. ImportMaster
    ''' and ImportDetails take turns filling and clearing it, because Hashtable.Add throws on a key
    ''' that is already present.
    ''' </summary>
    Dim ht As New Hashtable
    ''' <summary>
    ''' Last AttendanceId generated for a new master row. It is kept so the same id can be passed to
    ''' ImportDetails as the parent of the detail rows.
    ''' </summary>
    Dim attendanceId As Long = 0
    Dim AttendanceDetId As Long = 0
    ''' <summary>
    ''' Count of attendance dates for the division currently being imported. ImportMaster stores it
    ''' on the master row, and ImportDetails uses it as the denominator of each student's
    ''' percentage.
    ''' </summary>
    Dim maxDaysM As Long
    ''' <summary>
    ''' dtcheck is filled by checkMaxdays during validation and filled again by ImportMaster inside
    ''' the transaction. dtM holds the student list of the division that ImportDetails is
    ''' processing.
    ''' </summary>
    Dim dtMaster, dtM, dtcheck As DataTable
    ''' <summary>
    ''' Used as the key for isActionAvailable, so the import button is enabled only when the save
    ''' action is allowed for this caption.
    ''' </summary>
    Private cnstFormCaption As String = "Import Students Attendance"
    Private Sub init()
        initForm()
        refreshForm()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)
    End Sub
    ''' <summary>
    ''' Resets the combos and both date pickers, then re-applies the save permission to the import
    ''' button. Load and the refresh button both call it.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        dtpEnd.ResetText()
        dtpStart.ResetText()
        btnImport.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
    End Sub
    ''' <summary>
    ''' The order matters because each fill reads an earlier combo: division and term read the
    ''' course, assessment reads course and term, and trial reads the assessment ids that
    ''' getAssessmentId gathers.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        fillAssessment()
        fillTrial()
    End Sub
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, , , True, , , "2", "Asc", "CourseOrder")
    End Sub
    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ' With the -99999 value in the course combo, the table text gets WHERE 1=2. That condition
        ' is never true, so the list is refilled with no data rows.
        If cboCourse.SelectedValue = -99999L Then

            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, , , True, , , "2", "Asc", "SlOrder")
        Else
            ' Lists only the divisions that belong to the selected course, ordered by SlOrder.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, True, , , , , "2", "Asc", "SlOrder")
        End If
    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2 ", cboTerm, conSchool, , , True, , , "2", "Asc", "TermOrder")
        Else
            ' Terms are reached from the course through its parts, subjects, subject assessments
            ' and trials. DISTINCT is needed because many trials share one term, and without it
            ' the same term would repeat in the list.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "TermName", " Courses INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON Courses.CourseId = USACoursePart.CourseId where USACoursePart.CourseId =" & cboCourse.SelectedValue, cboTerm, conSchool, , , True, , , "2", "Asc", "TermOrder")
        End If
    End Sub
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        If cboTerm.SelectedValue = -99999L Then
            ucboFillBySort("AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2 ", cboAssessment, conSchool, , , True, , , "2", "Asc", "")
        Else
            ' Lists only the assessments that have at least one trial in the chosen term, for the
            ' chosen course, restricted to PartId gcnstPart1Id. DISTINCT collapses assessments
            ' repeated across subjects.
            ucboFillBySort(" DISTINCT USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort", " ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf & "                                WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ")AND ((USACoursePart.PartId)=" & gcnstPart1Id & ")) ", cboAssessment, conSchool, True, , , , , "2", "Asc", "AssessmentOrder")
        End If
    End Sub
    ''' <summary>
    ''' Puts into cboAssessment.Tag the assessment id text that fillTrial splices into an SQL IN
    ''' list. When the combo holds -9999, the Tag gets every listed id; otherwise it gets the single
    ''' selected value.
    ''' </summary>
    Private Sub getAssessmentId()
        cboAssessment.Tag = ""
        If cboAssessment.SelectedValue = -9999L Then
            ' Starts at index 1, so the first list entry is never included. Example: items 1 and 2
            ' with Id 3 and 7 give the Tag "3, 7".
            For i As Integer = 1 To cboAssessment.Items.Count - 1
                If i = 1 Then
                    Dim drv As DataRowView = cboAssessment.Items.Item(i)
                    cboAssessment.Tag = drv.Item("Id").ToString
                Else
                    Dim drv As DataRowView = cboAssessment.Items.Item(i)
                    cboAssessment.Tag += ", " & drv.Item("Id").ToString
                End If
            Next
        Else
            cboAssessment.Tag = cboAssessment.SelectedValue
        End If

    End Sub
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        getAssessmentId()
        If cboTerm.SelectedValue = -99999L Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2 ", cboTrial, conSchool, , , True, , , "2", "Asc", "")
        Else
            ' When getAssessmentId found no ids, an IN () list would be invalid SQL, so the trial
            ' list is left empty instead.
            If cboAssessment.Tag <> Nothing Then
                ' Trials are restricted to the chosen term, course and part, and to every
                ' assessment id in the Tag. DISTINCT removes trials repeated across subjects.
                ucboFillBySort(" DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", " USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USATrialMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf & "                                    WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId) In (" & cboAssessment.Tag & ")) AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", cboTrial, conSchool, True, , , , , "2", "Asc", "USACourseSubjectTrial.TrialOrder")
            Else
                ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2 ", cboTrial, conSchool, , , True, , , "2", "Asc", "")

            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns True when no division in the selection has any attendance date between the two
    ''' pickers. With -9999 in the division combo, every division of the course is checked;
    ''' otherwise only the selected division is checked.
    ''' </summary>
    Private Function checkMaxdays() As Boolean
        Dim strsql As String
        If cboDivision.SelectedValue = -9999L Then
            ' The picker dates go into #date# literals written month-first, which is how such a
            ' literal is read.
            strsql = "select divisions.DivisionId,COUNT(AttDate)as MaxDays from (StudentAttendanceMaster inner join (Divisions inner join Courses on Divisions.CourseID=Courses.CourseID) on StudentAttendanceMaster.DivisionId=divisions.DivisionID) where divisions.CourseID=" & cboCourse.SelectedValue & " and AttDate between #" & dtpStart.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# and #" & dtpEnd.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# " & vbCrLf & "group by divisions.DivisionId having COUNT(AttDate)<>0"
            dtcheck = getDataTable(strsql, conSchool)
        Else
            strsql = "select divisions.DivisionId,COUNT(AttDate)as MaxDays from (StudentAttendanceMaster inner join (Divisions inner join Courses on Divisions.CourseID=Courses.CourseID) on StudentAttendanceMaster.DivisionId=divisions.DivisionID) where divisions.DivisionID=" & cboDivision.SelectedValue & " and AttDate between #" & dtpStart.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# and #" & dtpEnd.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#" & vbCrLf & "group by divisions.DivisionId having COUNT(AttDate)<>0"
            dtcheck = getDataTable(strsql, conSchool)
        End If
        ' Any returned row means at least one division has dates in the range, so the result is
        ' False and validation continues.
        If dtcheck.Rows.Count > 0 Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which shows a message and focuses
    ''' the offending control. The database check through checkMaxdays runs only after every combo
    ''' and the date order have passed.
    ''' </summary>
    Private Function isValidImport() As Boolean
        If cboCourse.SelectedValue = -99999L Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboDivision.SelectedValue = -99999L Then
            uMsgE(" Select Division")
            cboDivision.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999L Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999L Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999L Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf DateValue(dtpStart.Text) > DateValue(dtpEnd.Text) Then
            uMsgE("Start Date must be less than End Date")
            dtpStart.Focus()
            Return False
        ElseIf checkMaxdays() Then
            uMsgE("No Data to Import")
            btnImport.Focus()
            Return False

        ElseIf cboAssessment.SelectedValue <> -9999L Then
            If cboTrial.SelectedValue = -9999L Then
                uMsgE(" Select Single Assessment")
                cboTrial.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds or updates one USAAttendanceMaster row per division that has attendance in the date
    ''' range. Existing rows are matched on division, term and trial, and each is followed by its
    ''' student details. Every query and save runs on tranObj, so the caller's rollback undoes the
    ''' whole import.
    ''' </summary>
    Private Sub ImportMaster(ByVal tranObj As OleDbTransaction)
        Dim cmd As New OleDbCommand
        ht = New Hashtable

        Dim strsql As String
        Dim checkId As Long
        ' The WHERE clause excludes rows whose AttDate is outside the range or null. Any group
        ' that is returned therefore has a MaxDays of at least 1, which keeps ImportDetails from
        ' dividing by zero.
        strsql = "select divisions.DivisionId,COUNT(AttDate)as MaxDays from (StudentAttendanceMaster inner join (Divisions inner join Courses on Divisions.CourseID=Courses.CourseID) on StudentAttendanceMaster.DivisionId=divisions.DivisionID) where divisions.CourseID=" & cboCourse.SelectedValue & " and AttDate between #" & dtpStart.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# and #" & dtpEnd.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# "
        ' A -9999 division adds no division filter, so every division of the course that has dates
        ' gets its own master row.
        If cboDivision.SelectedValue <> -9999L Then
            strsql += " and StudentAttendanceMaster.DivisionID=" & cboDivision.SelectedValue
        End If
        strsql += " group by divisions.DivisionId"
        dtcheck = getDataTable(strsql, conSchool, tranObj)
        If dtcheck.Rows.Count > 0 Then
            For i As Integer = 0 To dtcheck.Rows.Count - 1
                ' ht must be empty at the start of each iteration. Each branch below clears it
                ' before calling ImportDetails, which adds its own keys to the same table.
                ht.Add("DivisionId", dtcheck.Rows(i).Item("DivisionId"))
                maxDaysM = dtcheck.Rows(i).Item("MaxDays")
                ht.Add("MaxDays", maxDaysM)
                ht.Add("TermId", cboTerm.SelectedValue)

                ' A -9999 trial is stored as a null TrialId, so one master row covers the whole
                ' term for that division.
                If cboTrial.SelectedValue = -9999L Then
                    ht.Add("TrialId", DBNull.Value)
                Else
                    ht.Add("TrialId", cboTrial.SelectedValue)
                End If
                If cboTrial.SelectedValue = -9999L Then
                    ' The null trial is matched with Is Null, because an equality test against
                    ' NULL never matches in SQL and would insert a duplicate master row on every
                    ' import.
                    If isExistingRecord("USAAttendanceMaster", "DivisionId = (" & dtcheck.Rows(i).Item("DivisionId") & ") And TermId= (" & cboTerm.SelectedValue & ") And ((USAAttendanceMaster.TrialId) Is Null)", tranObj) = True Then
                        checkId = getValue("USAAttendanceMaster", "AttendanceId", " USAAttendanceMaster.DivisionId =" & dtcheck.Rows(i).Item("DivisionId") & " AND  ((USAAttendanceMaster.TrialId) Is Null) AND USAAttendanceMaster.TermId=" & cboTerm.SelectedValue, conSchool, tranObj)
                        ' Updates the existing master row in place, so it keeps its AttendanceId
                        ' and its existing detail rows can be matched again by ImportDetails.
                        saveRecords("USAAttendanceMaster", ht, "AttendanceId=" & checkId, conSchool, tranObj)
                        ht.Clear()
                        ImportDetails(checkId, maxDaysM, dtcheck.Rows(i).Item("DivisionId"), tranObj)

                    Else
                        ' No master row exists for this combination yet, so a new id is taken
                        ' inside the same transaction and inserted with the collected columns.
                        attendanceId = getNewId("AttendanceId", "USAAttendanceMaster", conSchool, tranObj)
                        ht.Add("AttendanceId", attendanceId)
                        saveRecords("USAAttendanceMaster", ht, "", conSchool, tranObj)
                        ht.Clear()
                        ImportDetails(attendanceId, maxDaysM, dtcheck.Rows(i).Item("DivisionId"), tranObj)
                    End If
                Else
                    If isExistingRecord("USAAttendanceMaster", "DivisionId = (" & dtcheck.Rows(i).Item("DivisionId") & ") And TermId= (" & cboTerm.SelectedValue & ") And ((USAAttendanceMaster.TrialId) = " & cboTrial.SelectedValue & ")", tranObj) = True Then


                        checkId = getValue("USAAttendanceMaster", "AttendanceId", " USAAttendanceMaster.DivisionId =" & dtcheck.Rows(i).Item("DivisionId") & " AND USAAttendanceMaster.TermId=" & cboTerm.SelectedValue & "And ((USAAttendanceMaster.TrialId) = " & cboTrial.SelectedValue & ")", conSchool, tranObj)
                        saveRecords("USAAttendanceMaster", ht, "AttendanceId=" & checkId, conSchool, tranObj)
                        ht.Clear()
                        ImportDetails(checkId, maxDaysM, dtcheck.Rows(i).Item("DivisionId"), tranObj)
                    Else

                        attendanceId = getNewId("AttendanceId", "USAAttendanceMaster", conSchool, tranObj)

                        ht.Add("AttendanceId", attendanceId)
                        saveRecords("USAAttendanceMaster", ht, "", conSchool, tranObj)
                        ht.Clear()
                        ImportDetails(attendanceId, maxDaysM, dtcheck.Rows(i).Item("DivisionId"), tranObj)
                    End If
                End If
            Next
        Else
            uMsgE("No data to Import")
            cboCourse.Focus()
        End If

    End Sub
    ''' <summary>
    ''' For each student in the division whose TerminationStatus is False, computes the days present
    ''' out of maxDay and the attendance percentage. It then inserts a USAAttendanceDet row for the
    ''' student or updates the existing one under masterAttendanceId. It expects ht to be empty on
    ''' entry.
    ''' </summary>
    Private Sub ImportDetails(ByVal masterAttendanceId As Long, ByVal maxDay As Integer, ByVal DivisionId As Integer, ByVal tranObj As OleDbTransaction)
        Dim cmd As New OleDbCommand
        Dim strsql As String
        Dim checkId, TotAfterNoon, TotForNoon As Long
        Dim Absent, TotAbsent As Decimal
        Dim AttPercentage As Decimal

        strsql = "SELECT Students.AdmissionNo FROM Students WHERE ((Students.TerminationStatus)=False) AND ((Students.DivisionID)=" & DivisionId & ") ORDER BY Students.ClassNo"
        dtM = getDataTable(strsql, conSchool, tranObj)

        For j As Integer = 0 To dtM.Rows.Count - 1
            ht.Add("AttendanceId", masterAttendanceId)
            ht.Add("AdmissionNo", dtM.Rows(j).Item("AdmissionNo"))

            ' Counts the forenoon 'A' marks for this admission number in the date range. The count
            ' covers any attendance master, with no restriction to DivisionId.
            strsql = "SELECT Count(StudentAttendanceDetails.AdmissionNo) AS AbsentDays" & vbCrLf & "                        FROM StudentAttendanceMaster INNER JOIN StudentAttendanceDetails ON StudentAttendanceMaster.AttendanceId = StudentAttendanceDetails.AttendanceId" & vbCrLf & "                        WHERE (StudentAttendanceDetails.AdmissionNo=" & dtM.Rows(j).Item("AdmissionNo") & ") AND  AttDate between #" & dtpStart.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# and #" & dtpEnd.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# AND ((StudentAttendanceDetails.ForNoon)='A')"
            cmd = New OleDbCommand(strsql, conSchool, tranObj)
            TotForNoon = cmd.ExecuteScalar
            strsql = " SELECT Count(StudentAttendanceDetails.AdmissionNo) AS AbsentDays" & vbCrLf & "                        FROM StudentAttendanceMaster INNER JOIN StudentAttendanceDetails ON StudentAttendanceMaster.AttendanceId = StudentAttendanceDetails.AttendanceId" & vbCrLf & "                        WHERE (StudentAttendanceDetails.AdmissionNo=" & dtM.Rows(j).Item("AdmissionNo") & ")  and AttDate between #" & dtpStart.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# and #" & dtpEnd.Value.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# AND ((StudentAttendanceDetails.AfterNoon)='A')"
            cmd = New OleDbCommand(strsql, conSchool, tranObj)
            TotAfterNoon = cmd.ExecuteScalar
            ' Each absent half-day counts as half a day. Example: maxDay 20 with 3 forenoon and 2
            ' afternoon absences gives TotAbsent 2.5, NoofDays 17.5 and a percentage of 87.5
            ' before ourRound.
            TotAbsent = (TotForNoon + TotAfterNoon) / 2
            ' Despite its name, Absent holds the days present, and that is the value stored as
            ' NoofDays.
            Absent = maxDay - TotAbsent
            ht.Add("NoofDays", Absent)
            AttPercentage = (Absent / maxDay) * 100
            AttPercentage = ourRound(AttPercentage)
            ht.Add("AttPercentage", AttPercentage)
            ' The student's detail row is matched on admission number and master id. If it exists
            ' it is updated in place; otherwise a new AttendanceDetId is generated and inserted.
            If isExistingRecord("USAAttendanceDet", "AdmissionNo = (" & dtM.Rows(j).Item("AdmissionNo") & ") And AttendanceId= (" & masterAttendanceId & ")", tranObj) = True Then
                checkId = getValue("USAAttendanceDet", "AttendanceDetId", " USAAttendanceDet.AdmissionNo =" & dtM.Rows(j).Item("AdmissionNo") & " AND USAAttendanceDet.AttendanceId=" & masterAttendanceId, conSchool, tranObj)
                saveRecords("USAAttendanceDet", ht, "AttendanceDetId=" & checkId, conSchool, tranObj)
                ht.Clear()
            Else
                AttendanceDetId = getNewId("AttendanceDetId", "USAAttendanceDet", conSchool, tranObj)
                ht.Add("AttendanceDetId", AttendanceDetId)
                saveRecords("USAAttendanceDet", ht, "", conSchool, tranObj)
                ht.Clear()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills every combo through init and shows the wait cursor meanwhile. Any exception restores
    ''' the cursor and is passed to errorTrap instead of stopping the form from opening.
    ''' </summary>
    Private Sub frmImportStudentAttendance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            init()
            btnImport.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            cboCourse.Select()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Refilling a combo by resetting its DataSource also raises SelectedIndexChanged.
            ' Checking the focused control limits the cascade to changes made while the user is on
            ' this combo, so other controls' refills don't trigger it again.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboCourse" Then
                If cboCourse.SelectedValue <> Nothing Then
                    fillDivision()
                    fillTerm()
                    fillAssessment()
                    fillTrial()
                    cboCourse.Focus()
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' A division change refills term, assessment and trial in the same order as initCombo.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboDivision" Then
                If cboDivision.SelectedValue <> Nothing Then
                    fillTerm()
                    fillAssessment()
                    fillTrial()
                    cboDivision.Focus()
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" Then
                If cboTerm.SelectedValue <> Nothing Then
                    fillAssessment()
                    fillTrial()
                    cboTerm.Focus()
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAssessment" Then
                If cboAssessment.SelectedValue <> Nothing Then
                    fillTrial()
                    cboAssessment.Focus()
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTrial" Then
                If cboTrial.SelectedValue <> Nothing Then
                    cboTrial.Focus()
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Runs validation, then performs the whole import inside one transaction on conSchool. Nothing
    ''' is written until Commit succeeds.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim tranObj As OleDbTransaction
        Dim transFlag As Boolean = False
        Try
            If isValidImport() Then
                tranObj = conSchool.BeginTransaction
                transFlag = True
                ImportMaster(tranObj)
                tranObj.Commit()
                transFlag = False
                uMsgI("Imported Successfully")
            End If
        Catch ex As Exception
            ' transFlag is True only between BeginTransaction and a successful Commit, so Rollback
            ' is called only while a transaction is open, including when Commit itself throws.
            If transFlag Then
                tranObj.Rollback()
            End If
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds all combos and the date pickers from the database, then returns focus to the course
    ''' combo.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            cboCourse.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Pressing Enter moves focus through the selection controls in order: course, division, term,
    ''' assessment, trial, start date, end date, the import button, and back to the course combo.
    ''' </summary>
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboDivision_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                dtpStart.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub dtpStart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStart.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                dtpEnd.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub dtpEnd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpEnd.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnImport.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnImport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnImport.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
