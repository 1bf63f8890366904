''' <summary>
''' Lets staff record, for one course, which option subject each student takes under an optional
''' course subject. Each choice is a row of USAStudentOptions keyed by AdmissionNo, CourseSubjectId
''' and SubjectId. The user picks a course, optionally a division, an optional subject (status 'O')
''' and an option (status 'T'), and each pick re-runs the queries behind two checkbox lists:
''' students with no row for that optional subject, and students already given the chosen option.
''' Save buttons insert rows for the first list in one OleDb transaction, and delete buttons remove
''' rows for the second list once no trial mark entry exists for those students. The combos carry
''' values the code tests against: -99999 means nothing chosen and, for divisions, -9999 means no
''' division filter.
''' </summary>
Public Class frmStudentOptionalSubject
    ''' <summary>
    ''' Startup sequence run from the Load handler: form decoration first, then the same reset the
    ''' Refresh button uses.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    Dim cnstFormCaption As String = "Set Student Optional"


    ''' <summary>
    ''' Resets the combos to their starting state. Division and optional subject are bound with a
    ''' 1=2 filter, so no table rows load until a course is chosen, when
    ''' cboCourse_SelectedIndexChanged rebinds both with real filters.
    ''' </summary>
    Private Sub fillCombo()

        ' DataSource is cleared before Items.Clear because a bound ComboBox does not allow its
        ' Items collection to be changed.
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        cboOptSub.DataSource = Nothing
        cboOptSub.Items.Clear()
        ucboFillBySort("CourseSubjectId", "SubjectName", "USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2" & cboCourse.SelectedValue, cboOptSub, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        fillOptionCombo()

    End Sub
    ''' <summary>
    ''' Lists every subject whose SubjectStatus is 'T' as a possible option, whatever the chosen
    ''' course or optional subject. Rebinding drops the earlier binding, so a caller that needs a
    ''' particular option assigns cboOption.SelectedValue afterwards, as btnPopupOption_Click does.
    ''' </summary>
    Private Sub fillOptionCombo()
        cboOption.DataSource = Nothing
        cboOption.Items.Clear()
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE SubjectStatus='T'", cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Returns the screen to its empty state: combos reloaded, division put on -99999, both lists
    ''' emptied under fresh headers, and the four action buttons disabled until both subject combos
    ''' hold a value.
    ''' </summary>
    Private Sub refreshForm()
        fillCombo()
        cboDivision.SelectedValue = -99999
        lvStudNotSetOption.Items.Clear()
        lvStudSetOption.Items.Clear()
        fillListHeader()
        lblOptionSubject.Text = "Option"
        cboCourse.Select()
        uEnableControls(False, btnSave, btnSaveAll, btnDelete, btnDeleteAll)
    End Sub
    ''' <summary>
    ''' Rebuilds the columns of both lists the same way. Column 0 is a blank 25-pixel checkbox
    ''' column whose header box is drawn by the DrawColumnHeader handlers. Column 4 holds
    ''' AdmissionNo at width 0, hidden but read as SubItems(4) by save, delete and the mark check.
    ''' Recreating the columns also drops the header Tag, so the select-all box shows unchecked
    ''' after every refresh.
    ''' </summary>
    Private Sub fillListHeader()
        '''not set option'''
        lvStudNotSetOption.Items.Clear()
        lvStudNotSetOption.Columns.Clear()
        lvStudNotSetOption.View = View.Details
        lvStudNotSetOption.Columns.Add("", 25, HorizontalAlignment.Center)
        lvStudNotSetOption.Columns.Add("Class.No.", 60, HorizontalAlignment.Center)
        lvStudNotSetOption.Columns.Add("Name", 145, HorizontalAlignment.Left)
        lvStudNotSetOption.Columns.Add("Division", 60, HorizontalAlignment.Left)
        lvStudNotSetOption.Columns.Add("AdmissionNo", 0, HorizontalAlignment.Center)

        '''''''''''''set option''''''''''''''
        lvStudSetOption.Items.Clear()
        lvStudSetOption.Columns.Clear()
        lvStudSetOption.View = View.Details
        lvStudSetOption.Columns.Add("", 25, HorizontalAlignment.Center)
        lvStudSetOption.Columns.Add("Class.No.", 60, HorizontalAlignment.Center)
        lvStudSetOption.Columns.Add("Name", 145, HorizontalAlignment.Left)
        lvStudSetOption.Columns.Add("Division", 60, HorizontalAlignment.Left)
        lvStudSetOption.Columns.Add("AdmissionNo", 0, HorizontalAlignment.Center)
    End Sub
    ''' <summary>
    ''' Sets up the shared frmSelect popup to pick one USASubjectMaster row (SubjectId as key,
    ''' SubjectName shown) under the given WHERE text, offset from this form, and shows it modally.
    ''' Callers read gSelectReturnId afterwards and treat -1 as no pick.
    ''' </summary>
    Private Sub SelectOption(ByVal condition As String)
        With frmSelect
            .LoadSelectDet("SubjectId", "SubjectName", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "USASubjectMaster"
            .currOrderBy = "SubjectName"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 360
            .currTop = Me.Location.Y + 120
            .currConn = conSchool
            .currWhere = condition
            .currFormHW(300, 300)
            .currCapName1 = "Subject"
            .currColWidth(5, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' Same popup as SelectOption but over the subject, course-part and course-subject join,
    ''' returning CourseSubjectId so the result can go straight into cboOptSub.SelectedValue.
    ''' </summary>
    Private Sub SelectOptSub(ByVal condition As String)
        With frmSelect
            .LoadSelectDet("CourseSubjectId", "SubjectName", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId "
            .currOrderBy = "SubjectName"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 350
            .currTop = Me.Location.Y + 90
            .currConn = conSchool
            .currWhere = condition
            .currFormHW(300, 300)
            .currCapName1 = "Subject"
            .currColWidth(5, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' Fills the left list with students of the chosen course who have no USAStudentOptions row for
    ''' the chosen optional subject. The subquery ignores SubjectId, so a student already given any
    ''' option of that subject drops out of this list.
    ''' </summary>
    Private Sub fillnotSetStudOptionSub()
        lvStudNotSetOption.Items.Clear()
        If cboOptSub.SelectedValue <> -99999L Then
            ' Students is left-joined to Divisions so students without a division still appear,
            ' with an empty division cell.
            Dim strSql As String = "SELECT Students.ClassNo,Students.Name,Divisions.Description,Students.AdmissionNo From Students LEFT Join Divisions On (Students.DivisionId = Divisions.DivisionId)  Where Students.CourseID =" & cboCourse.SelectedValue
            ' -9999 is the all-divisions entry that cboCourse_SelectedIndexChanged selects; any
            ' other value limits the list to that one division.
            If cboDivision.SelectedValue <> -9999L Then
                strSql = strSql & "  AND Students.DivisionId= " & cboDivision.SelectedValue
            End If
            strSql = strSql & "AND Students.AdmissionNo NOT IN (SELECT  AdmissionNo FROM USAStudentOptions WHERE CourseSubjectId=" & cboOptSub.SelectedValue & ") ORDER BY Divisions.SlOrder,Students.ClassNo,Students.AdmissionNoActual,Students.Name "
            Dim dt As DataTable = getDataTable(strSql, conSchool, Nothing)
            For Each dr As DataRow In dt.Rows
                ' Builds five cells from four query columns: cell 0 stays blank for the checkbox
                ' and cells 1 to 4 take drArr(0) to drArr(3). A row (12, name, A, 345) becomes
                ' blank, 12, name, A, 345, which puts the admission number in hidden column 4.
                Dim itemArr(4) As String
                Dim drArr() As Object = dr.ItemArray
                For i As Integer = 0 To 4
                    If i = 0 Then
                        itemArr(i) = ""
                    Else
                        itemArr(i) = drArr(i - 1).ToString()
                    End If
                Next
                Dim itemListView As ListViewItem = New ListViewItem(itemArr)
                lvStudNotSetOption.Items.Add(itemListView)
            Next
            ' Buttons need both an optional subject and an option, because save and delete write
            ' and match both ids.
            If cboOptSub.SelectedValue <> -99999L AndAlso cboOption.SelectedValue <> -99999L Then
                uEnableControls(True, btnSave, btnSaveAll, btnDelete, btnDeleteAll)
            Else
                uEnableControls(False, btnSave, btnSaveAll, btnDelete, btnDeleteAll)
            End If
        Else
            lvStudNotSetOption.Items.Clear()
            uEnableControls(False, btnSave, btnSaveAll, btnDelete, btnDeleteAll)
        End If
    End Sub
    ''' <summary>
    ''' Fills the right list with students of the chosen course, and division unless -9999, who hold
    ''' a USAStudentOptions row matching both the optional subject and the option. It uses the same
    ''' ordering as the left list.
    ''' </summary>
    Private Sub fillSetStudOptionSub()
        lvStudSetOption.Items.Clear()
        If cboOptSub.SelectedValue <> -99999L AndAlso cboOption.SelectedValue <> -99999L Then
            ' Because of the inner join to USAStudentOptions, a student appears once for each
            ' matching row. save inserts only when no matching row exists.
            Dim strSql As String = "SELECT Students.ClassNo,Students.Name, Divisions.Description,Students.AdmissionNo " &
                " FROM(Students LEFT JOIN Divisions On Students.DivisionId = Divisions.DivisionId) " &
                "INNER JOIN USAStudentOptions On Students.AdmissionNo = USAStudentOptions.AdmissionNo " &
                " WHERE Students.CourseID =" & cboCourse.SelectedValue

            If cboDivision.SelectedValue <> -9999L Then
                strSql = strSql & " And Students.DivisionID = " & cboDivision.SelectedValue
            End If
            strSql = strSql & " AND USAStudentOptions.CourseSubjectId=" & cboOptSub.SelectedValue & " AND USAStudentOptions.SubjectId=" & cboOption.SelectedValue & " ORDER BY Divisions.SlOrder,Students.ClassNo,Students.AdmissionNoActual,Students.Name "

            Dim dt As DataTable = getDataTable(strSql, conSchool, Nothing)
            For Each dr As DataRow In dt.Rows
                Dim itemArr(4) As String
                Dim drArr() As Object = dr.ItemArray
                For i As Integer = 0 To 4
                    If i = 0 Then
                        itemArr(i) = ""
                    Else
                        itemArr(i) = drArr(i - 1).ToString()
                    End If
                Next
                Dim itemListView As ListViewItem = New ListViewItem(itemArr)
                lvStudSetOption.Items.Add(itemListView)
            Next
            ' In each handler that refreshes both lists, this call runs after
            ' fillnotSetStudOptionSub, so it sets the final enabled state of the four buttons.
            uEnableControls(True, btnSave, btnSaveAll, btnDelete, btnDeleteAll)
        Else
            lvStudSetOption.Items.Clear()
            uEnableControls(False, btnSave, btnSaveAll, btnDelete, btnDeleteAll)
        End If
    End Sub

    ''' <summary>
    ''' Blocks Save when nothing in the left list is checked. Save All does not call this.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If lvStudNotSetOption.CheckedItems.Count = 0 Then
            uMsgE("Select any student")
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Inserts one option row for a student inside the caller's transaction. The existence check
    ''' uses the same three ids, so a student who already holds this exact choice is skipped rather
    ''' than duplicated. The new OptionId is requested with the same transaction object.
    ''' </summary>
    Private Sub save(ByVal admissionNo As String, ByVal tranObj As OleDb.OleDbTransaction)
        Dim htblRecord As New Hashtable
        If Not isExistingRecord("USAStudentOptions", "AdmissionNo=" & admissionNo & "And CourseSubjectId=" & cboOptSub.SelectedValue & "And SubjectId=" & cboOption.SelectedValue, tranObj) Then
            htblRecord.Add("OptionId", getNewUnreservedId("OptionId", "USAStudentOptions", conSchool, tranObj))
            htblRecord.Add("AdmissionNo", admissionNo)
            htblRecord.Add("CourseSubjectId", cboOptSub.SelectedValue)
            htblRecord.Add("SubjectId", cboOption.SelectedValue)
            saveRecords("USAStudentOptions", htblRecord, "", conSchool, tranObj)
        End If
    End Sub
    ''' <summary>
    ''' Blocks Delete when nothing in the right list is checked. Delete All does not call this.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If lvStudSetOption.CheckedItems.Count = 0 Then
            uMsgE("Select any student")
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns True when deletion may go ahead. deleteAll = 0 checks every row of the right list,
    ''' and any other value checks only the checked rows. Admission numbers from hidden column 4 are
    ''' joined into an IN list: rows 101 and 102 give 101,102, and then 101,102 after TrimEnd. An
    ''' empty list returns False with no message.
    ''' </summary>
    Private Function checkMarkEntryDone(ByVal deleteAll As Integer) As Boolean
        Dim str As String = String.Empty
        Dim cmd As New OleDb.OleDbCommand

        If deleteAll = 0 Then ''DELETE ALL
            For countRec As Integer = 0 To lvStudSetOption.Items.Count - 1
                str = str & lvStudSetOption.Items(countRec).SubItems(4).Text & ","
            Next
        Else ''DELETE SELECTED
            For countRec As Integer = 0 To lvStudSetOption.CheckedItems.Count - 1
                str = str & lvStudSetOption.CheckedItems(countRec).SubItems(4).Text & ","
            Next
        End If
        str = str.TrimEnd(","c)
        If Not String.IsNullOrEmpty(str) Then
            ' Joins trial mark entries to their entry-by and detail rows and matches on student,
            ' optional subject and option. SELECT 1 yields 1 when any such row exists.
            Dim strSql As String = "SELECT 1 FROM (USATrialMarkEntry " &
                            "INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " &
                            "INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " &
                            "WHERE USATrialMarkEntryDet.AdmissionNo IN(" & str & ") And USATrialMarkEntry.CourseSubjectId=" & cboOptSub.SelectedValue & " And USATrialEntryBy.SubjectId=" & cboOption.SelectedValue
            Dim cmdExistMark As New OleDb.OleDbCommand(strSql, conSchool)

            ' ExecuteScalar returns Nothing when no row matches, which does not equal 1, so the
            ' function returns True and deletion is allowed.
            If cmdExistMark.ExecuteScalar = 1 Then
                uMsgE("Cannot change opted subject ; Mark entry already done for this subject for selected students")
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Removes the student's row for the chosen optional subject and option inside the caller's
    ''' transaction. Rows holding other options of the same subject are left in place.
    ''' </summary>
    Private Sub delete(ByVal admissionNo As String, ByVal tranObj As OleDb.OleDbTransaction)
        deleteRecords("USAStudentOptions", "AdmissionNo=" & admissionNo & "And CourseSubjectId=" & cboOptSub.SelectedValue & "And SubjectId=" & cboOption.SelectedValue, conSchool, tranObj)
    End Sub
    ''' <summary>
    ''' Runs init, attaches tooltips to the four action buttons and hides btnChange. Only the
    ''' Ctrl+Shift+F2 shortcut in the form's KeyDown handler shows btnChange again.
    ''' </summary>
    Private Sub frmStudentOptionalSubject_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Call init()
            ' Delays are in milliseconds: a tip appears after one second and stays five, and
            ' ShowAlways shows it even when the form is not active.
            Dim t As ToolTip = New ToolTip()
            t.AutoPopDelay = 5000
            t.InitialDelay = 1000
            t.ReshowDelay = 500
            t.ShowAlways = True
            t.SetToolTip(btnSave, "Selected students are automatically saved")
            t.SetToolTip(btnSaveAll, "All students are automatically saved")
            t.SetToolTip(btnDelete, "Selected students are automatically removed")
            t.SetToolTip(btnDeleteAll, "All students are automatically removed")

            btnChange.Visible = False

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' This handler and the other combo handlers act only when their own combo has focus. A
    ''' SelectedIndexChanged raised while code rebinds or assigns SelectedValue with focus elsewhere
    ''' therefore does not cascade into more queries.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ' Skips the event raised while the combo holds no value, such as during a
                    ' rebind.
                    If cboCourse.SelectedValue <> Nothing Then
                        cboDivision.DataSource = Nothing
                        cboDivision.Items.Clear()
                        cboOptSub.DataSource = Nothing
                        cboOptSub.Items.Clear()

                        ' For a real course, that course's divisions are listed and -9999 is
                        ' selected, meaning no division filter. Otherwise the empty list is bound
                        ' and -99999 is selected.
                        If cboCourse.SelectedValue <> -99999L Then
                            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
                            cboDivision.SelectedValue = -9999
                        Else
                            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
                            cboDivision.SelectedValue = -99999
                        End If
                        ' Optional subjects come from course parts of this course whose subject
                        ' has SubjectStatus 'O'. -99999 is then selected, so no students load
                        ' until the user picks one.
                        ucboFillBySort("CourseSubjectId", "SubjectName", "USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USASubjectMaster.SubjectStatus='O'", cboOptSub, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
                        fillOptionCombo()
                        cboOptSub.SelectedValue = -99999
                        lblOptionSubject.Text = "Option"
                        cboCourse.Focus()
                        ' Both lists are emptied because their rows depended on the previous
                        ' course.
                        fillListHeader()
                        lvStudNotSetOption.Items.Clear()
                        lvStudSetOption.Items.Clear()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' A division change re-queries both lists, since both filter on division.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    If cboDivision.SelectedValue <> Nothing Then
                        fillListHeader()
                        fillnotSetStudOptionSub()
                        fillSetStudOptionSub()
                        cboDivision.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Changing the optional subject relabels the option area, rebinds the option combo and refills
    ''' only the left list. The right list is cleared because it needs an option chosen for the new
    ''' subject.
    ''' </summary>
    Private Sub cboOptSub_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOptSub.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboOptSub" Then
                    If cboOptSub.SelectedValue <> Nothing Then
                        If cboOptSub.SelectedValue <> -99999L Then
                            lblOptionSubject.Text = cboOptSub.Text & " Option"
                        Else
                            lblOptionSubject.Text = "Option"
                        End If
                        fillOptionCombo()
                        fillListHeader()
                        fillnotSetStudOptionSub()
                        lvStudSetOption.Items.Clear()
                        cboOptSub.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboOption_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboOption.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboOption" Then
                    If cboOption.SelectedValue <> Nothing Then

                        fillListHeader()
                        fillnotSetStudOptionSub()
                        fillSetStudOptionSub()
                        cboOption.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Popup alternative to cboOptSub, filtered to the chosen course's optional subjects, or to
    ''' nothing through 1=2 when no course is chosen.
    ''' </summary>
    Private Sub btnPopupOptSub_Click(sender As Object, e As EventArgs) Handles btnPopupOptSub.Click
        Try
            Dim condition As String = ""
            If cboCourse.SelectedValue <> -99999L Then
                condition = "USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USASubjectMaster.SubjectStatus='O'"
            Else
                condition = "1=2"
            End If

            SelectOptSub(condition)

            ' Unlike the combo handler, this path clears both lists instead of re-querying the
            ' left one. Students reappear on the next division or option change.
            If gSelectReturnId <> -1 Then
                cboOptSub.SelectedValue = CInt(gSelectReturnId)
                lblOptionSubject.Text = cboOptSub.Text & " Option"
                fillOptionCombo()
                fillListHeader()
                lvStudNotSetOption.Items.Clear()
                lvStudSetOption.Items.Clear()
                cboOptSub.Focus()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Popup alternative to cboOption over the same SubjectStatus 'T' subjects that the combo
    ''' lists.
    ''' </summary>
    Private Sub btnPopupOption_Click(sender As Object, e As EventArgs) Handles btnPopupOption.Click
        Try
            Dim condition As String = "SubjectStatus='T'"
            SelectOption(condition)

            If gSelectReturnId <> -1 Then
                ' The combo is rebound before the returned id is assigned, and then both lists are
                ' re-queried as in cboOption_SelectedIndexChanged. Focus is not on cboOption at
                ' this point, so that handler skips the assignment.
                fillOptionCombo()
                cboOption.SelectedValue = CInt(gSelectReturnId)
                fillListHeader()
                fillnotSetStudOptionSub()
                fillSetStudOptionSub()
                cboOption.Focus()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' DrawColumnHeader is raised only while the list is owner-drawn. Column 0 gets a checkbox that
    ''' reflects the Boolean kept in the header Tag, and every other header is drawn by default.
    ''' </summary>
    Private Sub lvStudNotSetOption_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles lvStudNotSetOption.DrawColumnHeader
        Try
            If e.ColumnIndex = 0 Then
                e.DrawBackground()
                Dim headerChecked As Boolean = False
                Try
                    ' A Tag that cannot be converted leaves headerChecked False. Convert.ToBoolean
                    ' of Nothing is also False, so freshly built columns show unchecked.
                    headerChecked = Convert.ToBoolean(e.Header.Tag)
                Catch ex As Exception
                End Try
                Dim state As VisualStyles.CheckBoxState = If(headerChecked, VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal)
                CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(e.Bounds.Left + 4, e.Bounds.Top + 4), state)
            Else
                e.DrawDefault = True
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Owner drawing is on for the header checkbox, so items are handed back to default drawing
    ''' here.
    ''' </summary>
    Private Sub lvStudNotSetOption_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles lvStudNotSetOption.DrawItem
        Try
            e.DrawDefault = True
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Clicking the checkbox header flips the Tag and sets every row's Checked to the new value,
    ''' which makes it a select-all or clear-all toggle. Invalidate repaints the header with the new
    ''' state.
    ''' </summary>
    Private Sub lvStudNotSetOption_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvStudNotSetOption.ColumnClick
        Try
            If e.Column = 0 Then
                Dim headerChecked As Boolean = False
                Try
                    headerChecked = Convert.ToBoolean(lvStudNotSetOption.Columns(e.Column).Tag)
                Catch ex As Exception
                End Try
                lvStudNotSetOption.Columns(e.Column).Tag = Not headerChecked
                For Each item As ListViewItem In lvStudNotSetOption.Items
                    item.Checked = Not headerChecked
                Next
                lvStudNotSetOption.Invalidate()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same header checkbox drawing as the left list, read from this list's own column 0 Tag.
    ''' </summary>
    Private Sub lvStudSetOption_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles lvStudSetOption.DrawColumnHeader
        Try
            If e.ColumnIndex = 0 Then
                e.DrawBackground()
                Dim headerChecked As Boolean = False
                Try
                    headerChecked = Convert.ToBoolean(e.Header.Tag)
                Catch ex As Exception
                End Try
                Dim state As VisualStyles.CheckBoxState = If(headerChecked, VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal)
                CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(e.Bounds.Left + 4, e.Bounds.Top + 4), state)
            Else
                e.DrawDefault = True
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub lvStudSetOption_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles lvStudSetOption.DrawItem
        Try
            e.DrawDefault = True
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Select-all toggle for the right list, which decides the rows that Delete acts on.
    ''' </summary>
    Private Sub lvStudSetOption_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvStudSetOption.ColumnClick
        Try
            If e.Column = 0 Then
                Dim headerChecked As Boolean = False
                Try
                    headerChecked = Convert.ToBoolean(lvStudSetOption.Columns(e.Column).Tag)
                Catch ex As Exception
                End Try
                lvStudSetOption.Columns(e.Column).Tag = Not headerChecked
                For Each item As ListViewItem In lvStudSetOption.Items
                    item.Checked = Not headerChecked
                Next
                lvStudSetOption.Invalidate()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Inserts rows for the checked students of the left list in one transaction, so either every
    ''' insert is committed or the first failure rolls them all back.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim isTrans As Boolean = False
        Try
            If isValidSave() Then
                Me.Cursor = Cursors.WaitCursor
                ''''''Begin Transaction
                tranObj = conSchool.BeginTransaction()
                isTrans = True
                For countRec As Integer = 0 To lvStudNotSetOption.CheckedItems.Count - 1
                    Call save(lvStudNotSetOption.CheckedItems(countRec).SubItems(4).Text, tranObj)
                Next
                tranObj.Commit()
                ' isTrans is cleared right after Commit so that an error while refreshing the
                ' lists does not call Rollback on a committed transaction.
                isTrans = False
                ' The refresh moves the saved students out of the left list and, since they now
                ' hold the chosen option, into the right one.
                fillListHeader()
                fillnotSetStudOptionSub()
                fillSetStudOptionSub()
                btnSave.Focus()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ' Rollback runs only while the transaction is open. If BeginTransaction itself failed,
            ' isTrans is still False.
            If isTrans Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same as Save but over every row of the left list, with no selection check. An empty list
    ''' commits an empty transaction.
    ''' </summary>
    Private Sub btnSaveAll_Click(sender As Object, e As EventArgs) Handles btnSaveAll.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim isTrans As Boolean = False
        Try
            Me.Cursor = Cursors.WaitCursor
            ''''''Begin Transaction
            tranObj = conSchool.BeginTransaction()
            isTrans = True
            For countRec As Integer = 0 To lvStudNotSetOption.Items.Count - 1
                Call save(lvStudNotSetOption.Items(countRec).SubItems(4).Text, tranObj)
            Next
            tranObj.Commit()
            isTrans = False
            fillListHeader()
            fillnotSetStudOptionSub()
            fillSetStudOptionSub()
            btnSaveAll.Focus()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            If isTrans Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Checks the selection first and then refuses to delete if any checked student already has
    ''' trial marks for this optional subject and option. Only then are all checked rows deleted in
    ''' one transaction.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim isTrans As Boolean = False
        Try
            If isValidDelete() Then
                If checkMarkEntryDone(1) Then 'delete selected
                    Me.Cursor = Cursors.WaitCursor
                    ''''''Begin Transaction
                    tranObj = conSchool.BeginTransaction()
                    isTrans = True
                    For countRec As Integer = 0 To lvStudSetOption.CheckedItems.Count - 1
                        Call delete(lvStudSetOption.CheckedItems(countRec).SubItems(4).Text, tranObj)
                    Next
                    tranObj.Commit()
                    isTrans = False
                    fillListHeader()
                    fillnotSetStudOptionSub()
                    fillSetStudOptionSub()
                    btnDelete.Focus()
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            If isTrans Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the option row of every student in the right list after the mark-entry check covers
    ''' all of them. checkMarkEntryDone returns False for an empty list, so nothing runs in that
    ''' case.
    ''' </summary>
    Private Sub btnDeleteAll_Click(sender As Object, e As EventArgs) Handles btnDeleteAll.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim isTrans As Boolean = False
        Try
            If checkMarkEntryDone(0) Then 'delete all
                Me.Cursor = Cursors.WaitCursor
                ''''''Begin Transaction
                tranObj = conSchool.BeginTransaction()
                isTrans = True
                For countRec As Integer = 0 To lvStudSetOption.Items.Count - 1
                    Call delete(lvStudSetOption.Items(countRec).SubItems(4).Text, tranObj)
                Next
                tranObj.Commit()
                isTrans = False
                fillListHeader()
                fillnotSetStudOptionSub()
                fillSetStudOptionSub()
                btnDeleteAll.Focus()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If isTrans Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Resets the whole screen to its initial state through refreshForm.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshForm()
            cboCourse.Focus()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves focus to the next selector along the chain course, division, optional subject,
    ''' option.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboDivision.Focus()
        End If
    End Sub
    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboOptSub.Focus()
        End If
    End Sub
    Private Sub cboOptSub_KeyDown(sender As Object, e As KeyEventArgs) Handles cboOptSub.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboOption.Focus()
        End If
    End Sub
    Private Sub cboOption_KeyDown(sender As Object, e As KeyEventArgs) Handles cboOption.KeyDown
        If e.KeyValue = Keys.Enter Then
            ' At the end of the chain, Save gets focus only when it is enabled; otherwise Refresh
            ' does.
            If btnSave.Enabled Then
                btnSave.Focus()
            Else
                btnRefresh.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Popup buttons continue the Enter chain: the optional-subject popup leads to cboOption, and
    ''' the option popup leads to Save.
    ''' </summary>
    Private Sub btnPopupOptSub_KeyDown(sender As Object, e As KeyEventArgs) Handles btnPopupOptSub.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboOption.Focus()
        End If
    End Sub
    Private Sub btnPopupOption_KeyDown(sender As Object, e As KeyEventArgs) Handles btnPopupOption.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSave.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Ctrl+Shift+F2 shows and focuses the btnChange button hidden at load. Escape hides it again
    ''' and closes the form.
    ''' </summary>
    Private Sub frmStudentOptionalSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyData
                Case Keys.Control Or Keys.Shift Or Keys.F2
                    btnChange.Visible = True
                    btnChange.Focus()
                Case Keys.Escape
                    btnChange.Visible = False
                    Me.Close()
            End Select
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Opens frmMEStudentOptionalSubject modally, so this handler waits until that form closes.
    ''' </summary>
    Private Sub btnChange_Click(sender As Object, e As EventArgs) Handles btnChange.Click
        Try
            frmMEStudentOptionalSubject.ShowDialog()
            frmMEStudentOptionalSubject.BringToFront()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
