' Moves a batch of students from one option subject to another within an optional subject of a
' course and division, and keeps the per-division trial entry rows in step with the move. The
' combos cascade. Course fills division and optional subject, and optional subject plus division
' fills the "from" option list. The "to" option list is every subject with SubjectStatus 'T'.
' Students are picked in a popup whose comma-separated result is held in strSelCont, and that
' selection is cleared whenever an upstream filter changes. On save, isValidSave (including the
' mark-level check in isvalidLevel) runs first, then save and saveRefresh share one transaction on
' conSchool that is rolled back on any exception.
Imports System.Data.OleDb
Public Class frmMEStudentOptionalSubject
    Private cnstFormCaption As String = "Student Optional Subject"
    Dim strStudentId As String
    ''' <summary>
    ''' Comma-separated admission numbers returned by the student popup; empty means no student is
    ''' chosen. It is cleared whenever course, division, optional subject or "from" option changes,
    ''' because the popup list was filtered by those values.
    ''' </summary>
    Dim strSelCont As String
    ''' <summary>
    ''' Scratch SQL text shared by loadStudents and save.
    ''' </summary>
    Dim strQry As String
    Dim cmd As New OleDbCommand
    ''' <summary>
    ''' Trial entry-by rows for the chosen optional subject and course, loaded in save and read by
    ''' both of its loops.
    ''' </summary>
    Dim dtTemp As New DataTable
#Region " Common Functions"
    ''' <summary>
    ''' Runs the icon setup, then the combo fill, then refreshForm, which refills the combos and
    ''' clears the student box.
    ''' </summary>
    Private Sub init()
        initForm()
        initCombo()
        refreshForm()
    End Sub

    Private Sub initForm()
        '***Show the title icon
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Each combo has its DataSource dropped before Items.Clear, because WinForms does not allow
    ''' the Items collection of a bound ComboBox to be changed.
    ''' </summary>
    Private Sub initCombo()
        cboCourse.DataSource = Nothing : cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", Me.cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
        cboDivision.DataSource = Nothing : cboDivision.Items.Clear()
        ' Division, optional subject and option start empty through an always-false WHERE; they
        ' are filled only by the selection handlers and popups below.
        ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", Me.cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        cboOptSub.DataSource = Nothing : cboOptSub.Items.Clear()
        ucboFillBySort("CourseSubjectId", "SubjectName", "USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2" & cboCourse.SelectedValue, Me.cboOptSub, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        cboOption.DataSource = Nothing : cboOption.Items.Clear()
        ucboFillBySort("USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId WHERE 1=2", Me.cboOption, conSchool, False, False, True, , , 2)
        fillChangeToOptionCombo()
    End Sub
    ''' <summary>
    ''' The "to" list does not depend on course, division or optional subject: it is every subject
    ''' flagged 'T'. Refilling it resets whatever target was chosen.
    ''' </summary>
    Private Sub fillChangeToOptionCombo()
        cboChangeOption.DataSource = Nothing : cboChangeOption.Items.Clear()
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE SubjectStatus='T'", Me.cboChangeOption, conSchool, False, False, True)
    End Sub
    ''' <summary>
    ''' Puts every combo back to its load state and drops the student selection, so no stale ids
    ''' survive into a save.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        '***Clear All textBoxes
        uTxtClear(txtStudent)
        strSelCont = String.Empty
    End Sub

#End Region

#Region " Popups "

    ''' <summary>
    ''' Sets up the shared frmSelect popup to list optional subjects that have at least one student
    ''' option and a trial mark entry. Course part is joined in so the caller's condition can filter
    ''' on CourseId. The chosen id comes back in gSelectReturnId.
    ''' </summary>
    Private Sub selectOptSub(ByVal condition As String)

        With frmSelect

            ' DISTINCT is needed because the joins to student options and trial entries repeat
            ' each course subject once per student and trial.
            .LoadSelectDet("DISTINCT USAStudentOptions.CourseSubjectId", "SubjectName")

            .currTable = " USACoursePart INNER JOIN ((USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId)  INNER JOIN USATrialMarkEntry ON USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId "
            .currOrderBy = "SubjectName"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 150
            .currTop = Me.Location.Y + 130
            .currConn = conSchool
            .currWhere = condition
            .currFormHW(300, 300)

            .currCapName1 = "Optional Subject"
            .currColWidth(2)
            .currCols = 1

            .ShowDialog()

        End With

    End Sub
    ''' <summary>
    ''' Lists option subjects that have a trial entry-by row for the same trial and subject. This is
    ''' the same join the cboDivision and cboOptSub handlers use, so the popup and the combo offer
    ''' the same choices once the caller adds the optional-subject and division filter.
    ''' </summary>
    Private Sub selectOption(ByVal condition As String)

        With frmSelect

            .LoadSelectDet("DISTINCT USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName")

            .currTable = "(USASubjectMaster INNER JOIN (USAStudentOptions INNER JOIN USATrialMarkEntry ON USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) INNER JOIN USATrialEntryBy ON (USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) AND (USAStudentOptions.SubjectId = USATrialEntryBy.SubjectId) "
            .currOrderBy = "SubjectName"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 610
            .currTop = Me.Location.Y + 90
            .currConn = conSchool
            .currWhere = condition
            .currFormHW(300, 300)

            .currCapName1 = "Option Subject"
            .currColWidth(2)
            .currCols = 1

            .ShowDialog()

        End With

    End Sub
    ''' <summary>
    ''' Uses the same fixed SubjectStatus='T' filter as fillChangeToOptionCombo, so the popup and
    ''' the "to" combo agree.
    ''' </summary>
    Private Sub selectChangetoOption()

        With frmSelect

            .LoadSelectDet("SubjectId", "SubjectName")

            .currTable = " USASubjectMaster "
            .currOrderBy = "SubjectName"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 610
            .currTop = Me.Location.Y + 90
            .currConn = conSchool
            .currWhere = " SubjectStatus='T' "
            .currFormHW(300, 300)

            .currCapName1 = "Option Subject"
            .currColWidth(2)
            .currCols = 1

            .ShowDialog()

        End With

    End Sub

    ''' <summary>
    ''' Lists distinct students who hold an option row for a course subject that has trial marks
    ''' recorded for them. Results are ordered by class number and name. The panel's selection is
    ''' read back from gSelectStringId by btnPopupStudent_Click.
    ''' </summary>
    Private Sub selectStudent(ByVal condition As String)
        With frmSelectPanel1
            .LoadSelectDet("DISTINCT Students.AdmissionNo", "Students.ClassNo", "Students.AdmissionNoActual", "Divisions.Description", "Name")
            .currTable = " USATrialMarkEntry INNER JOIN ((((USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo)  INNER JOIN USATrialMarkEntryDet ON USAStudentOptions.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) INNER JOIN Divisions ON Students.DivisionID = Divisions.DivisionID)  INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId) ON (USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) "
            .currOrderBy = "Students.ClassNo,Name"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 280
            .currTop = Me.Location.Y + 40
            .currConn = conSchool
            .currWhere = condition
            .currFormHW(340, 650)
            .currCapName1 = "Cl.No."
            .currCapName2 = "Admission No."
            .currCapName3 = "Division"
            .currCapName4 = "Name"
            .currColWidth(6, 9, 8, 15)
            .currCols = 5
            .currCheck = Me.strSelCont
            .ShowDialog()
        End With
    End Sub
#End Region

#Region " Validation and Save "

    ''' <summary>
    ''' Shows the student selection in txtStudent: one id shows that student's name, several show a
    ''' count. For example, "101,102,103" splits into 3 items and shows "3 Students Selected".
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)
        strQry = String.Empty
        Dim arr As Array = Split(studId, ",")

        ' Split on an empty string still returns one element, so the strSelCont check below is
        ' what tells "one student" apart from "none".
        If arr.Length = 1 Then
            If strSelCont <> String.Empty Then
                ' The admission number is placed in the SQL without quotes, so it is compared as a
                ' number.
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= " & studId

                cmd = New OleDbCommand(strQry, conSchool)

                ' ExecuteScalar returns the first column of the first row, which here is the
                ' student's name.
                txtStudent.Text = cmd.ExecuteScalar

            Else
                txtStudent.Text = ""
            End If
        Else
            txtStudent.Text = arr.Length & " Students Selected"
        End If

    End Sub
    'Private Functions
    Private Function isvalidLevel() As Boolean
        ' i acts as a flag: it becomes 1 at the first trial where the two option subjects differ
        ' in mark level. The function then returns True, so True means "mismatch found" and
        ' isValidSave treats it as a reason to block.
        Dim i As Integer = 0
        Dim dtTrialEntry As New DataTable
        Dim droption, droptionTo As DataRow()
        Dim strquery As String
        Dim dtTE As New DataTable
        Dim dtOption As New DataTable
        Dim dtOptionTo As New DataTable
        ' Three SELECTs tag each student-option and trial pair with a mark level. C needs criteria
        ' rows under tool rows, T needs tool rows, and A needs only a trial detail row. Because
        ' all three are inner joins of growing depth, a pair with criteria marks appears as C, T
        ' and A, so the levels nest.
        strquery = "SELECT  USATrialMarkEntry.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId, " &
                "Students.CourseID, Students.DivisionID, ""C"" AS MarkLevel,USAStudentOptions.SubjectId " &
                "FROM ((USATrialMarkEntry INNER JOIN (USATrialMarkEntryDet INNER JOIN (USAToolMarkEntryDet INNER JOIN " &
                "USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON " &
                "USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN " &
                "USAStudentOptions ON (USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) AND (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId)) INNER JOIN " &
                "Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo " &
                "UNION " &
                "SELECT  USATrialMarkEntry.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId, " &
                "Students.CourseID, Students.DivisionID, ""T"" AS MarkLevel,USAStudentOptions.SubjectId " &
                "FROM (USATrialMarkEntry INNER JOIN (USATrialMarkEntryDet INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN " &
                "(Students INNER JOIN USAStudentOptions ON Students.AdmissionNo = USAStudentOptions.AdmissionNo) ON (USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) AND (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) " &
                "UNION " &
                "SELECT  USATrialMarkEntry.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntry.CourseSubjectId, " &
                "Students.CourseID, Students.DivisionID, ""A"" AS MarkLevel,USAStudentOptions.SubjectId " &
                "FROM (USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN " &
                "(Students INNER JOIN USAStudentOptions ON Students.AdmissionNo = USAStudentOptions.AdmissionNo) ON (USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) AND " &
                "(USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId)"
        ' Links the tagged rows to USATrialEntryBy by division, trial and subject. It keeps only
        ' the "from" and "to" subjects for the chosen course, division and optional subject.
        ' DISTINCT collapses the per-student rows to one row per trial, subject and level.
        dtTE = getDataTable("SELECT DISTINCT S1.TrialEntryId, S1.CourseSubjectTrialId, S1.DivisionID, USATrialEntryBy.SubjectId, S1.MarkLevel" &
                "                FROM (" & strquery & ") AS S1 INNER JOIN USATrialEntryBy ON (S1.DivisionID = USATrialEntryBy.DivisionId) AND (S1.TrialEntryId = USATrialEntryBy.TrialEntryId) AND (S1.SubjectId = USATrialEntryBy.SubjectId) " &
                 "                WHERE (((USATrialEntryBy.SubjectId) IN (" & cboOption.SelectedValue & "," & cboChangeOption.SelectedValue & ")) AND ((S1.DivisionID)=" & cboDivision.SelectedValue & ")  AND ((S1.CourseID)=" & cboCourse.SelectedValue & ") AND ((S1.CourseSubjectId)=" & cboOptSub.SelectedValue & "))", conSchool)
        ' With no rows, i stays 0 and the function returns False, so the change is allowed.
        If dtTE.Rows.Count > 0 Then
            ' Distinct trial ids, so each trial is compared once.
            dtTrialEntry = dtTE.DefaultView.ToTable(True, "TrialEntryId")
            For J As Integer = 0 To dtTrialEntry.Rows.Count - 1
                droption = dtTE.Select("TrialEntryId=" & dtTrialEntry.Rows(J).Item("TrialEntryId") & " AND SubjectId=" & cboOption.SelectedValue)
                If droption.Count > 0 Then
                    dtOption = droption.CopyToDataTable
                Else
                    ' An empty table replaces CopyToDataTable here, because CopyToDataTable throws
                    ' on an empty row set.
                    dtOption = New DataTable
                End If
                droptionTo = dtTE.Select("TrialEntryId=" & dtTrialEntry.Rows(J).Item("TrialEntryId") & " AND SubjectId=" & cboChangeOption.SelectedValue)
                If droptionTo.Count > 0 Then
                    dtOptionTo = droptionTo.CopyToDataTable
                Else
                    dtOptionTo = New DataTable
                End If

                ' A trial is compared only when both subjects have marks in it; if either has
                ' none, that trial cannot block the change.
                If dtOption.Rows.Count > 0 And dtOptionTo.Rows.Count > 0 Then
                    Dim dtOptionCount As DataRow() = dtOption.Select("MarkLevel='C'")
                    Dim dtOptionToCount As DataRow() = dtOptionTo.Select("MarkLevel='C'")
                    Dim dtOptionPhase1 As DataRow() = dtOption.Select("MarkLevel='T'")
                    Dim dtOptionToPhase1 As DataRow() = dtOptionTo.Select("MarkLevel='T'")
                    Dim dtOptionPhase2 As DataRow() = dtOption.Select("MarkLevel='A'")
                    Dim dtOptionToPhase2 As DataRow() = dtOptionTo.Select("MarkLevel='A'")
                    ' Each level must be present for both subjects or for neither. Example: "from"
                    ' has C, T and A while "to" has only T and A, so the C counts are 1 and 0, i
                    ' becomes 1 and the loop stops.
                    If (dtOptionCount.Count > 0 And dtOptionToCount.Count > 0) Or (dtOptionCount.Count = 0 And dtOptionToCount.Count = 0) Then
                    Else
                        i = 1
                        Exit For
                    End If
                    If (dtOptionPhase1.Count > 0 And dtOptionToPhase1.Count > 0) Or (dtOptionPhase1.Count = 0 And dtOptionToPhase1.Count = 0) Then
                    Else
                        i = 1
                        Exit For
                    End If
                    If (dtOptionPhase2.Count > 0 And dtOptionToPhase2.Count > 0) Or (dtOptionPhase2.Count = 0 And dtOptionToPhase2.Count = 0) Then
                    Else
                        i = 1
                        Exit For
                    End If
                End If
            Next
        End If
        If i = 1 Then
            isvalidLevel = True
        Else
            isvalidLevel = False

        End If
    End Function
    ''' <summary>
    ''' The checks run in order and stop at the first failure, which shows a message and moves focus
    ''' to the offending control. gSelectNoId is the value a combo holds when nothing is chosen. The
    ''' last check queries the database through isvalidLevel.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If (cboCourse.SelectedValue = gSelectNoId) Then
            uMsgE("Select Course")
            Me.cboCourse.Focus()
            Return False
        ElseIf (Me.cboDivision.SelectedValue = gSelectNoId) Then
            uMsgE("Select Division")
            Me.cboDivision.Focus()
            Return False
        ElseIf (Me.cboOptSub.SelectedValue = gSelectNoId) Then
            uMsgE("Select Optional Subject")
            Me.cboOptSub.Focus()
            Return False
        ElseIf (cboOption.SelectedValue = gSelectNoId) Then
            uMsgE("Select From Option Subject")
            Me.cboOption.Focus()
            Return False
        ElseIf (strSelCont = String.Empty) Then
            uMsgE("Select Student")
            Me.btnPopupStudent.Focus()
            Return False
        ElseIf (Me.cboChangeOption.SelectedValue = gSelectNoId) Then
            uMsgE("Select To Option Subject")
            Me.cboChangeOption.Focus()
            Return False
        ElseIf cboOption.SelectedValue = cboChangeOption.SelectedValue Then
            uMsgE("From Option Subject and To Option Subject cannot be same")
            Me.cboChangeOption.Focus()
            Return False
        ElseIf isvalidLevel() Then
            uMsgE("Can't change; Different Mark entry level found")
            Me.cboChangeOption.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Runs inside the caller's transaction. It loads the trial entry-by rows, the current "from"
    ''' option rows and the per-trial detail counts before any write. It then moves each selected
    ''' student's option to the "to" subject. Finally, for each trial, it adds a "to" entry-by row
    ''' if missing and removes the "from" row when the counted rows match the number of moved
    ''' students.
    ''' </summary>
    Private Sub save(tranObj As OleDbTransaction)
        'Private Variables
        Dim dr() As DataRow
        Dim drWrite() As DataRow
        Dim i As Integer
        Dim dtTrialEntry As New DataTable
        Dim dtOption As New DataTable
        Dim dtTrialEntryBy As New DataTable
        Dim dtTE02 As New DataTable
        Dim htSave As New Hashtable
        strQry = String.Empty
        Dim arr As Array = Split(strSelCont, ",")

        ' Entry-by rows for every trial of the optional subject in the course, across all
        ' divisions and subjects; later filters pick the "from" and "to" rows out of this one
        ' table.
        strQry = "SELECT USATrialMarkEntry.CourseSubjectId, USATrialEntryBy.TrialEntryId, USATrialEntryBy.DivisionId,EntryDate, " &
                  " USATrialEntryBy.SubjectId,USATrialEntryBy.TrialEntryById FROM ((USACoursePart INNER JOIN USACourseSubject ON " &
                  " USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATrialMarkEntry ON " &
                  " USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) INNER JOIN USATrialEntryBy ON " &
                  " USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId " &
                  " WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboOptSub.SelectedValue & ") " &
                  " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "));"
        dtTemp = New DataTable
        dtTemp = getDataTable(strQry, conSchool, tranObj)
        ' Narrows to the "from" subject in the chosen division; the distinct TrialEntryId values
        ' of these rows drive the second loop.
        dr = dtTemp.Select("SubjectId=" & cboOption.SelectedValue & " AND DivisionID=" & cboDivision.SelectedValue)
        If dr.Count > 0 Then
            dtTE02 = dr.CopyToDataTable
        End If

        dtTrialEntry = dtTE02.DefaultView.ToTable(True, "TrialEntryId")

        ' Option rows now on the "from" subject for this optional subject in the division, looked
        ' up per student by AdmissionNo in the first loop.
        strQry = "SELECT USAStudentOptions.OptionId, USAStudentOptions.AdmissionNo, USAStudentOptions.SubjectId  FROM" &
                 " USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo " &
                 " WHERE (((USAStudentOptions.CourseSubjectId)=" & cboOptSub.SelectedValue & ")" &
                 " AND ((Students.DivisionID)=" & cboDivision.SelectedValue & ") " &
                 "AND ((USAStudentOptions.SubjectId)=" & cboOption.SelectedValue & ")) "
        dtOption = getDataTable(strQry, conSchool, tranObj)

        ' Per trial, counts trial detail rows of students in the division who are on the "from"
        ' subject. The count is read before the option updates below, so it reflects the state
        ' before the move.
        strQry = "SELECT  USATrialMarkEntry.TrialEntryId, Count(USATrialMarkEntryDet.TrialEntryId) AS CountOfTrialEntryId " &
                  " FROM USATrialMarkEntry INNER JOIN ((USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN " &
                  " USATrialMarkEntryDet ON USAStudentOptions.AdmissionNo = USATrialMarkEntryDet.AdmissionNo) ON (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) And (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) " &
                " WHERE(((Students.DivisionID) =" & cboDivision.SelectedValue & ") And ((USAStudentOptions.CourseSubjectId) =" & cboOptSub.SelectedValue & ") And ((USAStudentOptions.SubjectId) =" & cboOption.SelectedValue & ")) GROUP BY USATrialMarkEntry.TrialEntryId "
        dtTrialEntryBy = getDataTable(strQry, conSchool, tranObj)
        For i = 0 To arr.Length - 1

            ' Finds the student's current "from" option row, if any.
            dr = dtOption.Select("AdmissionNo=" & arr(i))
            htSave = New Hashtable
            htSave.Add("AdmissionNo", arr(i))
            htSave.Add("CourseSubjectId", cboOptSub.SelectedValue)
            htSave.Add("SubjectId", cboChangeOption.SelectedValue)
            ' An existing row is updated in place and keeps its OptionId; a student without one
            ' gets a new id and an inserted row.
            If dr.Count > 0 Then
                saveRecords("USAStudentOptions", htSave, "OptionId=" & dr(0).Item("OptionId"), conSchool, tranObj)
            Else
                htSave.Add("OptionId", getNewId("OptionId", "USAStudentOptions", conSchool))
                saveRecords("USAStudentOptions", htSave, "", conSchool, tranObj)
            End If
        Next
        For i = 0 To dtTrialEntry.Rows.Count - 1

            ' dr holds an existing "to" entry-by row for this trial and division; drWrite holds
            ' the "from" row that may be copied or removed.
            dr = dtTemp.Select("TrialEntryId=" & dtTrialEntry.Rows(i).Item("TrialEntryId") & " AND DivisionId=" & cboDivision.SelectedValue & " AND SubjectId=" & cboChangeOption.SelectedValue)
            drWrite = dtTemp.Select("TrialEntryId=" & dtTrialEntry.Rows(i).Item("TrialEntryId") & " AND DivisionId=" & cboDivision.SelectedValue & " AND SubjectId=" & cboOption.SelectedValue)
            Dim drTrialById() As DataRow = dtTrialEntryBy.Select("TrialEntryId=" & dtTrialEntry.Rows(i).Item("TrialEntryId"))
            ' A "to" row is inserted only when none exists, so moving a second batch into the same
            ' subject adds no duplicate.
            If dr.Count = 0 Then

                htSave = New Hashtable
                htSave.Add("TrialEntryId", dtTrialEntry.Rows(i).Item("TrialEntryId"))
                htSave.Add("DivisionId", cboDivision.SelectedValue)
                ' No staff is assigned to the new row; it is stamped with the logged-in user.
                htSave.Add("StaffId", DBNull.Value)
                htSave.Add("UserId", gLoginUserId)
                htSave.Add("SubjectId", cboChangeOption.SelectedValue)
                ' The "from" row's entry date is copied so the new row keeps the original date;
                ' the current time is used only when there is no "from" row.
                If drWrite.Count > 0 Then
                    htSave.Add("EntryDate", sqlDate(drWrite(0).Item("EntryDate"), True))
                Else
                    htSave.Add("EntryDate", sqlDate(DateTime.Now, True))
                End If
                htSave.Add("TrialEntryById", getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj))

                saveRecords("USATrialEntryBy", htSave, "", conSchool, tranObj)
            End If

            ' When the counted rows equal the number of students moved, no one is left on the
            ' "from" subject in this trial, so its entry-by row is deleted. Example: a count of 3
            ' with 3 students selected deletes the row; a count of 3 with 2 selected keeps it.
            If drTrialById(0).Item("CountOfTrialEntryId") = arr.Length Then
                deleteRecords("USATrialEntryBy", "TrialEntryById=" & drWrite(0).Item("TrialEntryById"), conSchool, tranObj)
            End If


        Next
    End Sub
    ''' <summary>
    ''' Passes the open transaction to the fill, so the refilled "from" list sees the uncommitted
    ''' moves. Course, division and optional subject stay set so another batch can be moved; the
    ''' students and the "to" choice are cleared.
    ''' </summary>
    Private Sub saveRefresh(tranobj As OleDbTransaction)
        uTxtClear(txtStudent)
        strSelCont = String.Empty
        cboOption.DataSource = Nothing : cboOption.Items.Clear()
        ucboFillBySort("DISTINCT USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster INNER JOIN (USAStudentOptions INNER JOIN USATrialMarkEntry ON USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId WHERE (((USAStudentOptions.CourseSubjectId)=" & Me.cboOptSub.SelectedValue & ")) ", Me.cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", tranobj)
        cboChangeOption.SelectedValue = CInt(gSelectNoId)
    End Sub
#End Region

#Region " Form Handles "

    ''' <summary>
    ''' The wait cursor covers init; the catch puts the normal cursor back before reporting.
    ''' </summary>
    Private Sub frmMEStudentOptionalSubject_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Cursor = Cursors.WaitCursor : init()
            Me.cboCourse.Select() : Cursor = Cursors.Default

        Catch ex As Exception
            Cursor = Cursors.Default : errorTrap(ex.Message, "Item")

        End Try

    End Sub

#Region " SelectedIndexChange "

    ''' <summary>
    ''' Each handler reacts only while its own combo is the active control, so fills and
    ''' SelectedValue changes made from code elsewhere do not cascade. The Nothing check skips the
    ''' moments while a list is being rebound.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        '----Fill the Combo according Course 
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If (cboCourse.SelectedValue <> Nothing) Then
                        cboDivision.DataSource = Nothing : cboDivision.Items.Clear()
                        cboOptSub.DataSource = Nothing : cboOptSub.Items.Clear()
                        cboOption.DataSource = Nothing : cboOption.Items.Clear()

                        ' A real course loads its divisions and the optional subjects that have
                        ' options and trial entries in that course; the placeholder loads empty
                        ' lists instead.
                        If Me.cboCourse.SelectedValue <> gSelectNoId Then
                            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
                            ucboFillBySort("DISTINCT USAStudentOptions.CourseSubjectId", "SubjectName", "USACoursePart INNER JOIN ((USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USATrialMarkEntry ON USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", cboOptSub, conSchool, False, False, True)
                        Else
                            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
                            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOptSub, conSchool, False, False, True)
                        End If

                        ' Everything below the course is reset: selections go back to none, the
                        ' "from" list is emptied, the "to" list is refilled and the student choice
                        ' is dropped.
                        cboDivision.SelectedValue = CInt(gSelectNoId) : cboOptSub.SelectedValue = CInt(gSelectNoId)
                        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True)
                        fillChangeToOptionCombo()
                        strSelCont = String.Empty : uTxtClear(txtStudent)
                        Me.cboCourse.Focus()
                    End If

                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' A new division invalidates the student selection and the "from" list, which are both
    ''' filtered by division.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        '----Fill the Option Subject Combo according Division
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    If (cboDivision.SelectedValue <> Nothing) Then
                        Me.cboDivision.Focus()
                        strSelCont = String.Empty : uTxtClear(txtStudent)
                        cboOption.DataSource = Nothing : cboOption.Items.Clear()
                        cboOption.DataSource = Nothing : cboOption.Items.Clear()
                        ' Both values are needed because the "from" query filters on optional
                        ' subject and on entry-by division.
                        If cboOptSub.SelectedValue <> gSelectNoId And cboDivision.SelectedValue <> gSelectNoId Then
                            ucboFillBySort("DISTINCT USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", "  (USASubjectMaster INNER JOIN (USAStudentOptions INNER JOIN USATrialMarkEntry ON USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) INNER JOIN USATrialEntryBy ON (USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) AND (USAStudentOptions.SubjectId = USATrialEntryBy.SubjectId) WHERE (((USAStudentOptions.CourseSubjectId)=" & cboOptSub.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & "))", cboOption, conSchool, False, False, True)
                        Else
                            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same refill as the division handler, triggered from the optional-subject side; students are
    ''' cleared because the popup filters by optional subject.
    ''' </summary>
    Private Sub cboOptSub_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOptSub.SelectedIndexChanged
        '----Fill the Option Subject Combo according Optional Subject
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboOptSub" Then
                    If (cboOptSub.SelectedValue <> Nothing) Then

                        cboOption.DataSource = Nothing : cboOption.Items.Clear()
                        If cboOptSub.SelectedValue <> gSelectNoId And cboDivision.SelectedValue <> gSelectNoId Then
                            ucboFillBySort("DISTINCT USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", "  (USASubjectMaster INNER JOIN (USAStudentOptions INNER JOIN USATrialMarkEntry ON USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) INNER JOIN USATrialEntryBy ON (USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) AND (USAStudentOptions.SubjectId = USATrialEntryBy.SubjectId) WHERE (((USAStudentOptions.CourseSubjectId)=" & cboOptSub.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & "))", cboOption, conSchool, False, False, True)
                        Else
                            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True)
                        End If
                        strSelCont = String.Empty : uTxtClear(txtStudent)
                        cboOptSub.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Only the student selection depends on the "from" subject, so that is all this handler
    ''' clears.
    ''' </summary>
    Private Sub cboOption_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOption.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboOption" Then
                    If (cboOption.SelectedValue <> Nothing) Then
                        strSelCont = String.Empty : uTxtClear(txtStudent)
                        Me.cboOption.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The "to" subject is not part of any filter, so changing it clears nothing.
    ''' </summary>
    Private Sub cboChangeOption_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboChangeOption.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboChangeOption" Then
                    If (cboChangeOption.SelectedValue <> Nothing) Then
                        Me.cboChangeOption.Focus()
                    End If
                End If

            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' With no course chosen, the condition is always false and the popup lists nothing.
    ''' </summary>
    Private Sub btnPopupOptSub_Click(sender As Object, e As EventArgs) Handles btnPopupOptSub.Click
        Try
            Dim strCondition As String = ""
            If cboCourse.SelectedValue <> gSelectNoId Then

                strCondition = "(((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")) "

            Else
                strCondition = "1=2"

            End If
            selectOptSub(strCondition)
            ' Acts only when the popup returned an id other than -1. Focus is on the button, so
            ' cboOptSub's handler does not run and the "from" list is refilled here. This fill
            ' filters by optional subject only, without the division filter the combo handlers
            ' use.
            If gSelectReturnId <> -1 Then : cboOptSub.SelectedValue = CInt(gSelectReturnId)
                cboOption.DataSource = Nothing : cboOption.Items.Clear()
                ucboFillBySort("DISTINCT USAStudentOptions.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster INNER JOIN (USAStudentOptions INNER JOIN USATrialMarkEntry ON USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId WHERE (((USAStudentOptions.CourseSubjectId)=" & Me.cboOptSub.SelectedValue & ")) ", cboOption, conSchool, False, False, True)
                fillChangeToOptionCombo()
                btnPopupOptSub.Focus()
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#Region " KeyDown"

    ''' <summary>
    ''' The Enter handlers below move focus through the entry order: course, division, optional
    ''' subject, "from" option, student popup, "to" option, save.
    ''' </summary>
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                Me.cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboDivision_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                Me.cboOptSub.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboOptSub_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboOptSub.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                Me.cboOption.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnPopupOptSub_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles btnPopupOptSub.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                Me.cboOption.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboOption_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboOption.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                Me.btnPopupStudent.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnPopupOption_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnPopupOption.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                Me.btnPopupStudent.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub btnPopupStudent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnPopupStudent.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                Me.cboChangeOption.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboChangeOption_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboChangeOption.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                Me.btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnPopupChangeOption_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnPopupChangeOption.KeyDown
        Try
            If (e.KeyValue = Keys.Enter) Then
                Me.btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


#End Region

#Region " Buttons Click "

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try : Me.Close()

        Catch ex As Exception : errorTrap(ex.Message, "Item")

        End Try
    End Sub
    ''' <summary>
    ''' refreshForm already refills the combos; initCombo refills them once more before focus
    ''' returns to course.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            'CleanScreen
            refreshForm()
            initCombo()
            cboCourse.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' If any of the four filters is unset, the condition is always false and the popup shows no
    ''' students. Otherwise course, division, optional subject and "from" subject are all ANDed in.
    ''' </summary>
    Private Sub btnPopupStudent_Click(sender As Object, e As EventArgs) Handles btnPopupStudent.Click
        Try
            Dim strCondition As String
            '------Load popup selected condition
            If cboCourse.SelectedValue = gSelectNoId Or cboDivision.SelectedValue = gSelectNoId Or cboOptSub.SelectedValue = gSelectNoId Or cboOption.SelectedValue = gSelectNoId Then
                strCondition = "1=2"
            Else
                strCondition = "1=1"

                If cboCourse.SelectedValue <> gSelectNoId Then
                    strCondition += " AND Students.CourseId=" & cboCourse.SelectedValue
                End If
                If cboDivision.SelectedValue <> gSelectNoId Then
                    strCondition += " AND Students.DivisionID=" & cboDivision.SelectedValue
                End If
                If cboOptSub.SelectedValue <> gSelectNoId Then
                    strCondition += " AND USAStudentOptions.CourseSubjectId=" & cboOptSub.SelectedValue
                End If
                If cboOption.SelectedValue <> gSelectNoId Then
                    strCondition += " AND USAStudentOptions.SubjectId=" & cboOption.SelectedValue
                End If


            End If
            frmSelectPanel1.BringToFront()
            frmSelectPanel1.pnlSms.Visible = True
            '------Load popup select
            selectStudent(strCondition)

            ' The popup leaves its selection in gSelectStringId. It is copied and shown only when
            ' it differs; for example, "12,15" shows "2 Students Selected".
            If strSelCont <> gSelectStringId Then
                strSelCont = gSelectStringId
                loadStudents(Me.strSelCont)
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The condition matches the one the combo handlers use, so the popup offers the same "from"
    ''' subjects as the combo.
    ''' </summary>
    Private Sub btnPopupOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopupOption.Click
        Try
            Dim strCondition As String = ""
            If cboOptSub.SelectedValue <> gSelectNoId And cboDivision.SelectedValue <> gSelectNoId Then

                strCondition = " (((USAStudentOptions.CourseSubjectId)=" & cboOptSub.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ")) "

            Else
                strCondition = "1=2"

            End If
            selectOption(strCondition)
            If gSelectReturnId <> -1 Then : cboOption.SelectedValue = CInt(gSelectReturnId)
                btnPopupOption.Focus()
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The "to" popup needs no form values; its filter is fixed in selectChangetoOption.
    ''' </summary>
    Private Sub btnPopupChangeOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopupChangeOption.Click
        Try

            selectChangetoOption()
            If gSelectReturnId <> -1 Then : cboChangeOption.SelectedValue = CInt(gSelectReturnId)
                btnPopupChangeOption.Focus()
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Validation, including isvalidLevel's query, runs before the transaction starts. save and
    ''' saveRefresh then share the transaction so the refilled list sees the changes. transFlag is
    ''' true only while the transaction is open, so the catch rolls back only a transaction that was
    ''' begun and not yet committed.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim tranObj As OleDbTransaction : Dim transFlag As Boolean = False

        Try
            If isValidSave() Then

                tranObj = conSchool.BeginTransaction : transFlag = True

                save(tranObj)
                saveRefresh(tranObj)
                tranObj.Commit() : transFlag = False

            End If

        Catch ex As Exception
            '***Rollback transaction if transFlag is true
            If transFlag Then : tranObj.Rollback() : End If

            errorTrap(ex.Message, "Item")

        End Try
    End Sub

#End Region

#End Region

End Class
