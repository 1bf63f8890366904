' Windows form that writes and removes lock records in USAUserPowerFinal and its option and tool
' child tables for one assessment, term and trial, across one course, all courses or a hand-picked
' set of courses. The course, assessment, term and trial combos are filled in cascade. Each query
' is filtered by the course id list that getCourseId stores in cboCourse.Tag, so that tag is
' rebuilt before every dependent fill. DateVisibility, set through FrmName, picks one of two
' paths: the dated path deletes and re-inserts final, option and tool rows carrying the picker's
' LockDate, while the mark-entry path handles only final rows with a null LockDate. Each lock or
' unlock runs its delete and insert steps inside one OleDbTransaction on conSchool, rolled back if
' any step throws, and a custom course panel (lstCustom) saves its checked ids in dsCustom so they
' can be restored and reused for the Tag.
Imports System
Imports System.Collections
Imports System.Data.OleDb
Public Class frmMultipleCourseLocking
    ''' <summary>
    ''' Set to 1 by MrkEntryLock when it inserts at least one row; btnLock resets it to 0 first, so
    ''' the result message reflects only the current click.
    ''' </summary>
    Dim LckStatus As Integer
    Dim DateVisibility As Integer = 0 'DateVisibility=0 means datewise 1 means marks entry
    ''' <summary>
    ''' Rows returned by DatewisegetSubjects or MrkEntrygetSubjects; the matching lock routine reads
    ''' them in the same click, so the fetch must run before the lock.
    ''' </summary>
    Dim dtUsrPwrFnl As New DataTable
    ''' <summary>
    ''' Shared scratch for SQL text and the command built from it; each method overwrites both
    ''' before executing, so neither carries meaning between calls.
    ''' </summary>
    Dim strQry As String
    Dim cmd As OleDbCommand
    ''' <summary>
    ''' Ids of the checked custom-list rows, filled from slot 0 by customOKk; it starts with 51
    ''' slots and is redimensioned when the list has more rows than that.
    ''' </summary>
    Dim strarray(50) As Integer
    Dim cntArray(1) As Integer
    Dim txtVl As Integer
    Dim cntCont As Integer
    Dim membCnt As Integer
    Dim rowchecknum As Integer
    ''' <summary>
    ''' Count of checked rows found by customOKk; customAdd joins only the first index entries of
    ''' strarray, and btnCustomOK treats zero as no custom choice.
    ''' </summary>
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
    ''' <summary>
    ''' Holds one table with Name, Condition and Id columns; each row keeps a saved custom selection
    ''' keyed by Name, and Id is a comma list without spaces that listCheck splits back apart.
    ''' </summary>
    Dim dsCustom As DataSet = New DataSet
    ''' <summary>
    ''' Comma-joined ids built by customAdd; getCourseId copies it into cboCourse.Tag while the
    ''' course combo is on -9998.
    ''' </summary>
    Dim customCourseId As String
    Dim customDivId(50) As Integer
    ''' <summary>
    ''' Result of splitting a saved Id list in listCheck; its elements are cleared on each listCheck
    ''' call and when an ordinary course is chosen.
    ''' </summary>
    Dim arrayId As Array
    ''' <summary>
    ''' Combo that opened the custom panel, set by cboCourse_SelectedIndexChanged; showSelectCustom
    ''' and the panel's OK and Cancel buttons act on it.
    ''' </summary>
    Dim ctrl As ComboBox
    ''' <summary>
    ''' Set to 1 by lstCustom_ItemCheck around its own change of the select-all box, so
    ''' chkCustomSelectAll_CheckedChanged skips re-setting every row.
    ''' </summary>
    Dim chkLod As Integer
    ''' <summary>
    ''' Key of the saved selection the panel is editing; it is compared with clscustomarray.Division
    ''' before a dsCustom row is stored or dropped.
    ''' </summary>
    Dim cmbString As String
    Dim cmbsubString As String
    ''' <summary>
    ''' Its Division member is the Name key under which the custom course selection is stored in
    ''' dsCustom.
    ''' </summary>
    Dim clscustomarray As New clsCustomArray

    ''' <summary>
    ''' Chooses the mode from the calling form's name: frmDatewiseLocking gives the dated path (0)
    ''' and frmMarkEntryLocking the mark-entry path (1); any other name leaves the current value,
    ''' which starts at 0. refreshForm reads the value to show or hide the date controls, so it has
    ''' to be set before Load for them to match.
    ''' </summary>
    Public Sub FrmName(ByVal frm As String)
        If frm = "frmDatewiseLocking" Then
            DateVisibility = 0
        ElseIf frm = "frmMarkEntryLocking" Then
            DateVisibility = 1
        End If
    End Sub

    ''' <summary>
    ''' Load entry point: the title icon is set first, then refreshForm performs the full reset.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        Call showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Resets the form to its start state; it also runs after every successful lock or unlock and
    ''' from btnRefresh.
    ''' </summary>
    Private Sub refreshForm()
        ' The custom table must exist before contentDelete below reads Tables(0).
        customok()
        ' Rebuilds the list columns each time; the list rows themselves are filled later by
        ' listCheck.
        listLoad()
        pnlCustom.Visible = False
        chkCustomSelectAll.Checked = False
        ' Drops any saved custom course selection, so a refresh starts again from the default
        ' course choice.
        contentDelete(clscustomarray.Division)
        ' initCombo loads the courses first and rebuilds the Tag before the dependent combos query
        ' with it.
        initCombo()
        dtpDate.Value = getServerDate()
        cboAssessment.Select()
        ' The date controls appear only on the dated path; the mark-entry path never reads dtpDate
        ' when it writes records.
        If DateVisibility = 0 Then
            dtpDate.Visible = True
            Label7.Visible = True
            Label9.Visible = True
        Else
            dtpDate.Visible = False
            Label7.Visible = False
            Label9.Visible = False
        End If
        ' Passes True for the combos, picker and lock buttons, matching the False passed when the
        ' custom panel was opened.
        Call uEnableControls(True, Me.cboCourse, Me.cboTerm, Me.cboAssessment, Me.cboTrial, Me.dtpDate, Me.btnLock, Me.btnUnlock)
        cboCourse.Select()
    End Sub

    ''' <summary>
    ''' Order matters: each fill reads the previous combo's selection, and every query after the
    ''' course fill uses cboCourse.Tag, which getCourseId sets right after the courses are loaded.
    ''' </summary>
    Private Sub initCombo()

        fillCourse()
        getCourseId()
        fillAssessment()
        fillTerm()
        fillTrial()
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ' Courses are listed ordered by CourseOrder.
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, True, False, False, False, "2", "Asc", "CourseOrder", Nothing)

    End Sub

    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        ' With no Tag, assessments from every course part are listed; otherwise the join is
        ' limited to course parts whose CourseId is in the Tag's list, e.g. Tag "5, 7" gives IN
        ' (5, 7).
        If cboCourse.Tag = Nothing Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId ", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId Where ((USACoursePart.CourseId) IN (" & cboCourse.Tag & "))", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' -99999 is the value the save checks answer with "Select Assessment Type"; in that case
        ' the WHERE 1=2 query matches no rows, so no terms are loaded.
        If cboAssessment.SelectedValue <> -99999 Then
            ' Only terms that have a trial row for the chosen assessment in one of the Tag's
            ' courses are listed, ordered by TermOrder.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And ((USACoursePart.CourseId) IN (" & cboCourse.Tag & "))", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' Both the assessment and the term must hold a value other than -99999; otherwise the
        ' WHERE 1=2 query leaves the trial list without trials.
        If cboAssessment.SelectedValue <> -99999 And cboTerm.SelectedValue <> -99999 Then
            ' Lists the trials in USACourseSubjectTrial that match the assessment, the term and
            ' the Tag's courses, with names taken from USATrialMaster.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And ((USACoursePart.CourseId) IN (" & cboCourse.Tag & "))", cboTrial, conSchool, False, False, True, False, False, 2, "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds cboCourse.Tag, the comma list of course ids that every later query places inside IN
    ''' (...).
    ''' </summary>
    Private Sub getCourseId()
        cboCourse.Tag = ""
        ' -9999 takes every course row from index 2 on, skipping items 0 and 1. Example: rows at
        ' indexes 2, 3 and 4 with Id 5, 7 and 9 give "5, 7, 9".
        If cboCourse.SelectedValue = -9999 Then
            For i = 2 To cboCourse.Items.Count - 1
                If i = 2 Then
                    Dim course As Data.DataRowView = cboCourse.Items(i)
                    cboCourse.Tag = course("Id").ToString
                Else
                    Dim course As Data.DataRowView = cboCourse.Items(i)
                    cboCourse.Tag += ", " & course("Id").ToString
                End If
            Next
        ElseIf cboCourse.SelectedValue = -9998 Then
            ' -9998 reuses the ids saved from the custom panel by customAdd.
            cboCourse.Tag = customCourseId
        Else
            ' Any other value is a single course id, used as is.
            cboCourse.Tag = cboCourse.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Collects the hidden Id sub-item of every checked list row into strarray and counts them in
    ''' index; btnCustomOK reads both right after the call.
    ''' </summary>
    Private Sub customOKk()
        ' Clearing first keeps ids from an earlier, larger selection from lingering beyond index.
        System.Array.Clear(strarray, 0, strarray.Length)
        ' ReDim discards the old contents, which costs nothing here because the array was just
        ' cleared, and guarantees one slot per list row.
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked Then
                ' Sub-item 1 holds the first field of the combo row copied in listCheck; assigning
                ' it to an Integer slot converts the text.
                strarray(index) = lstCustom.Items(i).SubItems(1).Text
                index = index + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Prepares dsCustom: Clear empties the rows, then a table is added, and the three columns are
    ''' created only while Tables(0) has none. Every other method reads Tables(0) only.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        If dsCustom.Tables(0).Columns.Count <= 0 Then
            dsCustom.Tables(0).Columns.Add("Name")
            dsCustom.Tables(0).Columns.Add("Condition")
            dsCustom.Tables(0).Columns.Add("Id")
        End If
    End Sub

    ''' <summary>
    ''' Removes every saved selection row whose Name equals the given key, then AcceptChanges
    ''' commits the removals.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        Dim i As Integer
        ' The guards let the method be called before any table or row exists.
        If dsCustom.Tables.Count > 0 Then
            If dsCustom.Tables(0).Rows.Count > 0 Then
                For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                    If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                        dsCustom.Tables(0).Rows(i).Delete()
                    End If
                Next
                dsCustom.AcceptChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the first index ids of value as one row holding Name, an IN condition and the joined
    ''' Id list. Example: index 2 with values 5 and 7 gives Id "5,7" and Condition "&lt;Name&gt;
    ''' IN(5,7) ".
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value As Integer())
        dsCustom.AcceptChanges()
        ' Relies on index as left by customOKk; the ids are joined with a bare comma so that
        ' listCheck can split them back apart.
        For i = 0 To index - 1
            If i = 0 Then
                customCourseId = value(i)
            Else
                customCourseId = customCourseId & "," & value(i)
            End If
        Next
        Dim Condition As String = Name & " IN(" & customCourseId & ") "
        ' rowKey is the row count before the add, which is the index the new row receives.
        Dim rowKey As Integer = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(rowKey)("Name") = Name
        dsCustom.Tables(0).Rows(rowKey)("Condition") = Condition
        dsCustom.Tables(0).Rows(rowKey)("Id") = customCourseId
    End Sub

    ''' <summary>
    ''' Fills lstCustom with the course rows (index 2 onward) and ticks those whose id appears in
    ''' the saved Id list for Name, restoring the previous custom choice.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            ' Array.Clear keeps the array's length but resets each element.
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        ' Only the course combo fills the list; each row gets the combo row's first field as
        ' sub-item 1 (the zero-width Id column) and its second field as sub-item 2 (the Name
        ' column).
        If cbo.Name = cboCourse.Name Then
            For i = 2 To cbo.Items.Count - 1
                Dim lstContent As New ListViewItem
                lstContent.SubItems.Add(cbo.Items(i)(0))
                lstContent.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(lstContent)
            Next i
        End If
        ' When several rows share Name, the last one wins; btnCustomOK deletes before it adds, so
        ' after its use there is at most one.
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")
            End If
        Next
        If Not IsNothing(arrayId) Then
            For i = 0 To arrayId.Length - 1
                For j = 0 To lstCustom.Items.Count - 1
                    ' Checking rows here raises lstCustom_ItemCheck, which can tick the select-all
                    ' box once every row ends up checked.
                    If arrayId(i) = lstCustom.Items(j).SubItems(1).Text Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows the panel in front of the form and takes focus away from the combos.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        If ctrl.Name = "cboCourse" Then
            ' Passes False to uEnableControls for the combos and buttons; the panel's OK or Cancel
            ' later passes True again.
            Call uEnableControls(False, Me.cboCourse, Me.cboTerm, Me.cboAssessment, Me.cboTrial, Me.dtpDate, Me.btnLock, Me.btnUnlock)
        End If
        pnlCustom.Focus()
        If ctrl.Name = "cboCourse" Then
            ' Fixed position next to the course combo.
            pnlCustom.Location = New Point(141, 36)
        End If
        pnlCustom.BringToFront()
    End Sub

    ''' <summary>
    ''' Three columns: a narrow one for the check box, a zero-width Id column holding sub-item 1,
    ''' and the visible Name column; headers are hidden.
    ''' </summary>
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub
    ''' <summary>
    ''' Dated-path lock check: assessment, term and trial must not be -99999, and the picker must
    ''' not be earlier than the server date. The first failure shows a message, focuses that control
    ''' and returns False.
    ''' </summary>
    Private Function DatewiseisValidSave() As Boolean
        If cboAssessment.SelectedValue = -99999 Then
            uMsgI("Select Assessment Type") : cboAssessment.Select() : Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgI("Select Term") : cboTerm.Select() : Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgI("Select Assessment") : cboTrial.Select() : Return False
        ElseIf CDate(getServerDate()) > dtpDate.Value Then
            uMsgI("Invalid Date") : dtpDate.Select() : dtpDate.Value = getServerDate() : Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clears the existing final, option and tool rows for the selected courses, term, trial and
    ''' assessment, whatever their LockDate, before DatewiseLock re-inserts them.
    ''' </summary>
    Private Sub DatewiseDelete(ByVal tranObj As OleDbTransaction)
        ' Tool rows go first and option rows next because both are reached only through a join on
        ' USAUserPowerFinal; deleting the final rows first would leave these deletes matching
        ' nothing.
        strQry = ("DELETE USAUserPowerFinalTool.*
                    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
                    WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")
        ' While a transaction is open on the connection, OleDb requires each command to carry it,
        ' so the command is given tranObj whenever there is one.
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(strQry, conSchool)
        Else
            cmd = New OleDbCommand(strQry, conSchool, tranObj)
        End If
        cmd.ExecuteNonQuery()
        strQry = ("DELETE USAUserPowerFinalOption.*
                    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                    WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(strQry, conSchool)
        Else
            cmd = New OleDbCommand(strQry, conSchool, tranObj)
        End If
        cmd.ExecuteNonQuery()
        ' Final rows go last, once nothing joined to them remains.
        strQry = ("DELETE USAUserPowerFinal.*
                   FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                   WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(strQry, conSchool)
        Else
            cmd = New OleDbCommand(strQry, conSchool, tranObj)
        End If
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Returns True only on Yes; DefaultButton2 makes No the default button, so pressing Enter does
    ''' not confirm.
    ''' </summary>
    Public Function uMsgBoxDatewiseDelete(ByVal DeleteName As String) As Boolean
        If MsgBox("Are you sure you want to Unlock ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm Multiple Course Locking Unlock") = vbYes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads every course, division, course subject, trial, tool and student-option combination for
    ''' the selection into dtUsrPwrFnl, ordered by CourseOrder then SlOrder, and returns whether any
    ''' row came back. The two LEFT JOINs keep subjects with no tool or no option, leaving ToolId or
    ''' SubjectId null, and DatewiseLock branches on those nulls.
    ''' </summary>
    Private Function DatewisegetSubjects()
        strQry = ("SELECT Distinct USACoursePart.CourseId, Courses.Description, Divisions.DivisionID, Divisions.Description AS DivName, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.CourseSubjectTrialId, USAStudentOptions.SubjectId, USACourseSubject.CourseSubjectId,Courses.CourseOrder, Divisions.SlOrder
                    FROM ((((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                    LEFT JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) LEFT JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId 
                    WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))
                    ORDER BY Courses.CourseOrder, Divisions.SlOrder")
        ' No transaction is passed, since btnLock calls this before it begins one.
        dtUsrPwrFnl = getDataTable(strQry, conSchool, Nothing)
        If dtUsrPwrFnl.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Inserts lock rows from dtUsrPwrFnl in three passes within the same transaction: final rows
    ''' per division, course subject and trial, then option rows per subject, then tool rows. The
    ''' later passes look up the FinalId written in the first, so the passes must run in this order.
    ''' </summary>
    Private Sub DatewiseLock(ByVal tranObj As OleDbTransaction)
        If dtUsrPwrFnl.Rows.Count > 0 Then

            For i = 0 To dtUsrPwrFnl.Rows.Count - 1
                Dim usrpwrfnl As New Hashtable
                ' Several rows can repeat the same division, course subject and trial with
                ' different tools or subjects; this lookup skips the insert when an earlier
                ' iteration already wrote that final row, since it runs in the same transaction.
                strQry = ("SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND (DivisionId = " & dtUsrPwrFnl.Rows(i)("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & ")")
                If tranObj Is Nothing Then
                    cmd = New OleDbCommand(strQry, conSchool)
                Else
                    cmd = New OleDbCommand(strQry, conSchool, tranObj)
                End If
                ' ExecuteScalar returns Nothing when no row matches.
                If cmd.ExecuteScalar Is Nothing Then
                    'Check Whether student options Exist Or not
                    strQry = ("SELECT USASubjectMaster.SubjectStatus
                            FROM USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                            WHERE (((USACourseSubject.CourseSubjectId)=" & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND ((USASubjectMaster.SubjectStatus)=""O""))")
                    If tranObj Is Nothing Then
                        cmd = New OleDbCommand(strQry, conSchool)
                    Else
                        cmd = New OleDbCommand(strQry, conSchool, tranObj)
                    End If
                    ' For a subject with status O, a final row is written only when at least one
                    ' student in that division has an option row for the course subject; any other
                    ' subject gets a final row unconditionally.
                    If cmd.ExecuteScalar = "O" Then
                        strQry = ("SELECT USAStudentOptions.CourseSubjectId, Students.DivisionID
                                FROM USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo
                                WHERE (((USAStudentOptions.CourseSubjectId)=" & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND ((Students.DivisionID) in (" & dtUsrPwrFnl.Rows(i)("DivisionId") & ")))")
                        If getDataTable(strQry, conSchool, tranObj).Rows.Count > 0 Then
                            usrpwrfnl.Add("DivisionId", dtUsrPwrFnl.Rows(i)("DivisionId"))
                            usrpwrfnl.Add("CourseSubjectTrialId", dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId"))
                            usrpwrfnl.Add("CourseSubjectId", dtUsrPwrFnl.Rows(i)("CourseSubjectId"))
                            ' Finalised is Y and LockDate is the picker value; this non-null
                            ' LockDate is what DatewisechkIfExist and DatewiseUnlock filter on.
                            usrpwrfnl.Add("Finalised", strSQL("Y"))
                            usrpwrfnl.Add("LockDate", sqlDate(dtpDate.Value, True))
                            usrpwrfnl.Add("FinalId", getNewId("FinalId", "USAUserPowerFinal", conSchool, tranObj))
                            saveRecords("USAUserPowerFinal", usrpwrfnl, "", conSchool, tranObj)
                        End If
                    Else
                        usrpwrfnl.Add("DivisionId", dtUsrPwrFnl.Rows(i)("DivisionId"))
                        usrpwrfnl.Add("CourseSubjectTrialId", dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId"))
                        usrpwrfnl.Add("CourseSubjectId", dtUsrPwrFnl.Rows(i)("CourseSubjectId"))
                        usrpwrfnl.Add("Finalised", strSQL("Y"))
                        usrpwrfnl.Add("LockDate", sqlDate(dtpDate.Value, True))
                        usrpwrfnl.Add("FinalId", getNewId("FinalId", "USAUserPowerFinal", conSchool, tranObj))
                        saveRecords("USAUserPowerFinal", usrpwrfnl, "", conSchool, tranObj)
                    End If
                End If
                usrpwrfnl.Clear()
            Next
            ' Second pass: only rows with a SubjectId get an option row, and only when a final row
            ' exists for them; status O subjects skipped in the first pass get nothing here.
            For i = 0 To dtUsrPwrFnl.Rows.Count - 1
                Dim usrpwrfnlopt As New Hashtable, fid As Integer
                If Not IsDBNull(dtUsrPwrFnl.Rows(i)("SubjectId")) Then
                    fid = -1
                    strQry = ("SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND (DivisionId = " & dtUsrPwrFnl.Rows(i)("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & ")")
                    If tranObj Is Nothing Then
                        cmd = New OleDbCommand(strQry, conSchool)
                    Else
                        cmd = New OleDbCommand(strQry, conSchool, tranObj)
                    End If
                    If cmd.ExecuteScalar IsNot Nothing Then
                        ' Runs the same query again to read the FinalId into fid.
                        fid = cmd.ExecuteScalar
                        strQry = ("SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & dtUsrPwrFnl.Rows(i)("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & ") AND (USAUserPowerFinalOption.FinalId = " & fid & ") AND (USAUserPowerFinalOption.SubjectId = " & dtUsrPwrFnl.Rows(i)("SubjectId") & ")")
                        If tranObj Is Nothing Then
                            cmd = New OleDbCommand(strQry, conSchool)
                        Else
                            cmd = New OleDbCommand(strQry, conSchool, tranObj)
                        End If
                        ' Skips the insert when an option row for this FinalId and SubjectId
                        ' already exists, as happens when a subject has several tools.
                        If cmd.ExecuteScalar Is Nothing Then
                            usrpwrfnlopt.Add("FinalId", fid)
                            usrpwrfnlopt.Add("SubjectId", dtUsrPwrFnl.Rows(i)("SubjectId"))
                            usrpwrfnlopt.Add("Finalised", strSQL("Y"))
                            usrpwrfnlopt.Add("LockDate", sqlDate(dtpDate.Value, True))
                            usrpwrfnlopt.Add("FinalOptionId", getNewId("FinalOptionId", "USAUserPowerFinalOption", conSchool, tranObj))
                            saveRecords("USAUserPowerFinalOption", usrpwrfnlopt, "", conSchool, tranObj)
                        End If
                    End If
                    usrpwrfnlopt.Clear()
                End If
            Next
            ' Third pass writes tool rows: with no SubjectId the tool hangs off the final row
            ' alone with a null FinalOptionId; with a SubjectId it needs the option row from the
            ' second pass. Rows without a ToolId write nothing.
            For i = 0 To dtUsrPwrFnl.Rows.Count - 1
                Dim usrPwrFnlTool As New Hashtable, fid, foid As Integer
                ' -1 marks not found; fid and foid are used only inside the branches where their
                ' lookup succeeded.
                fid = -1 : foid = -1
                strQry = ("SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND (DivisionId = " & dtUsrPwrFnl.Rows(i)("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & ")")
                If tranObj Is Nothing Then
                    cmd = New OleDbCommand(strQry, conSchool)
                Else
                    cmd = New OleDbCommand(strQry, conSchool, tranObj)
                End If
                If cmd.ExecuteScalar IsNot Nothing Then
                    fid = cmd.ExecuteScalar
                    If IsDBNull(dtUsrPwrFnl.Rows(i)("SubjectId")) And Not IsDBNull(dtUsrPwrFnl.Rows(i)("ToolId")) Then
                        usrPwrFnlTool.Add("FinalId", fid)
                        usrPwrFnlTool.Add("FinalOptionId", System.DBNull.Value)
                        usrPwrFnlTool.Add("ToolId", dtUsrPwrFnl.Rows(i)("ToolId"))
                        usrPwrFnlTool.Add("Finalised", strSQL("Y"))
                        usrPwrFnlTool.Add("LockDate", sqlDate(dtpDate.Value, True))
                        usrPwrFnlTool.Add("FinalToolId", getNewId("FinalToolId", "USAUserPowerFinalTool", conSchool, tranObj))
                        saveRecords("USAUserPowerFinalTool", usrPwrFnlTool, "", conSchool, tranObj)
                    ElseIf Not IsDBNull(dtUsrPwrFnl.Rows(i)("SubjectId")) And Not IsDBNull(dtUsrPwrFnl.Rows(i)("ToolId")) Then
                        strQry = ("SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND (USAUserPowerFinal.DivisionId = " & dtUsrPwrFnl.Rows(i)("DivisionId") & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & ") AND (USAUserPowerFinalOption.FinalId = " & fid & ") AND (USAUserPowerFinalOption.SubjectId = " & dtUsrPwrFnl.Rows(i)("SubjectId") & ")")
                        If tranObj Is Nothing Then
                            cmd = New OleDbCommand(strQry, conSchool)
                        Else
                            cmd = New OleDbCommand(strQry, conSchool, tranObj)
                        End If
                        ' If the second pass wrote no option row for this subject, no tool row is
                        ' written for it.
                        If cmd.ExecuteScalar IsNot Nothing Then
                            foid = cmd.ExecuteScalar
                            usrPwrFnlTool.Add("FinalId", fid)
                            usrPwrFnlTool.Add("FinalOptionId", foid)
                            usrPwrFnlTool.Add("ToolId", dtUsrPwrFnl.Rows(i)("ToolId"))
                            usrPwrFnlTool.Add("Finalised", strSQL("Y"))
                            usrPwrFnlTool.Add("LockDate", sqlDate(dtpDate.Value, True))
                            usrPwrFnlTool.Add("FinalToolId", getNewId("FinalToolId", "USAUserPowerFinalTool", conSchool, tranObj))
                            saveRecords("USAUserPowerFinalTool", usrPwrFnlTool, "", conSchool, tranObj)
                        End If
                    End If

                End If
                usrPwrFnlTool.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' True when any final row for the selection has a non-null LockDate, i.e. a dated lock exists;
    ''' the dated unlock proceeds only in that case.
    ''' </summary>
    Private Function DatewisechkIfExist() As Boolean
        strQry = ("Select  USAUserPowerFinal.CourseSubjectTrialId
                   FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                   WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUserPowerFinal.LockDate) Is Not Null) AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")
        If getDataTable(strQry, conSchool, Nothing).Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes only dated locks (non-null LockDate) for the selection, in the same child-first
    ''' order as DatewiseDelete so that the joins still reach the final rows.
    ''' </summary>
    Private Sub DatewiseUnlock(ByVal tranObj As OleDbTransaction)

        strQry = ("DELETE USAUserPowerFinalTool.*
                    FROM ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                    WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUserPowerFinal.LockDate) Is Not Null) AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(strQry, conSchool)
        Else
            cmd = New OleDbCommand(strQry, conSchool, tranObj)
        End If
        cmd.ExecuteNonQuery()
        strQry = ("DELETE USAUserPowerFinalOption.*
                   FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
                   WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUserPowerFinal.LockDate) Is Not Null) AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(strQry, conSchool)
        Else
            cmd = New OleDbCommand(strQry, conSchool, tranObj)
        End If
        cmd.ExecuteNonQuery()
        strQry = ("DELETE USAUserPowerFinal.*
                  FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                  WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUserPowerFinal.LockDate) Is Not Null) AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(strQry, conSchool)
        Else
            cmd = New OleDbCommand(strQry, conSchool, tranObj)
        End If
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Same checks as DatewiseisValidSave without the date test; btnUnlock uses this one in both
    ''' modes.
    ''' </summary>
    Private Function MrkEntryisValidSave() As Boolean
        If cboAssessment.SelectedValue = -99999 Then
            uMsgI("Select Assessment Type") : cboAssessment.Select() : Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgI("Select Term") : cboTerm.Select() : Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgI("Select Assessment") : cboTrial.Select() : Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Removes only final rows with a null LockDate, so dated locks survive a mark-entry lock.
    ''' </summary>
    Private Sub MrkEntryDelete(ByVal tranObj As OleDbTransaction)
        strQry = ("DELETE USAUserPowerFinal.*
                   FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                   WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUserPowerFinal.LockDate) Is Null) AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")

        If tranObj Is Nothing Then
            cmd = New OleDbCommand(strQry, conSchool)
        Else
            cmd = New OleDbCommand(strQry, conSchool, tranObj)
        End If
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Same confirmation as uMsgBoxDatewiseDelete: True only on Yes, with No as the default button.
    ''' </summary>
    Public Function uMsgBoxMrkEntryDelete(ByVal DeleteName As String) As Boolean
        If MsgBox("Are you sure you want to Unlock ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm Multiple Course Locking Unlock") = vbYes Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Like DatewisegetSubjects but without the tool and student-option joins, so each row is one
    ''' course, division, course subject and trial.
    ''' </summary>
    Private Function MrkEntrygetSubjects()
        strQry = ("SELECT Distinct USACoursePart.CourseId, Courses.Description, Divisions.DivisionID, Divisions.Description AS DivName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubject.CourseSubjectId,Courses.CourseOrder, Divisions.SlOrder
                    FROM ((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
                    WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))
                    ORDER BY Courses.CourseOrder, Divisions.SlOrder")
        dtUsrPwrFnl = getDataTable(strQry, conSchool, Nothing)
        If dtUsrPwrFnl.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Inserts a final row with a null LockDate for each fetched row that has no dated final row.
    ''' MrkEntryDelete has already removed the null-date rows, so only dated rows can match the
    ''' lookup, and those rows are skipped. LckStatus becomes 1 once any row is inserted.
    ''' </summary>
    Private Sub MrkEntryLock(ByVal tranObj As OleDbTransaction)
        If dtUsrPwrFnl.Rows.Count > 0 Then
            For i = 0 To dtUsrPwrFnl.Rows.Count - 1
                Dim usrpwrfnl As New Hashtable
                strQry = ("SELECT  FinalId
                                        FROM   USAUserPowerFinal
                                        WHERE (CourseSubjectId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectId") & ") AND ((USAUserPowerFinal.LockDate) Is Not Null) AND (DivisionId = " & dtUsrPwrFnl.Rows(i)("DivisionId") & ") AND (CourseSubjectTrialId = " & dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId") & ")")
                If tranObj Is Nothing Then
                    cmd = New OleDbCommand(strQry, conSchool)
                Else
                    cmd = New OleDbCommand(strQry, conSchool, tranObj)
                End If
                If cmd.ExecuteScalar Is Nothing Then
                    usrpwrfnl.Add("DivisionId", dtUsrPwrFnl.Rows(i)("DivisionId"))
                    usrpwrfnl.Add("CourseSubjectTrialId", dtUsrPwrFnl.Rows(i)("CourseSubjectTrialId"))
                    usrpwrfnl.Add("CourseSubjectId", dtUsrPwrFnl.Rows(i)("CourseSubjectId"))
                    usrpwrfnl.Add("Finalised", strSQL("Y"))
                    usrpwrfnl.Add("LockDate", DBNull.Value)
                    usrpwrfnl.Add("FinalId", getNewId("FinalId", "USAUserPowerFinal", conSchool, tranObj))
                    saveRecords("USAUserPowerFinal", usrpwrfnl, "", conSchool, tranObj)
                    LckStatus = 1
                End If
                usrpwrfnl.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' True when any final row for the selection has a null LockDate.
    ''' </summary>
    Private Function MrkEntrychkIfExist() As Boolean
        strQry = ("Select  USAUserPowerFinal.CourseSubjectTrialId
                    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                    WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUserPowerFinal.LockDate) Is Null) AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")
        If getDataTable(strQry, conSchool, Nothing).Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Deletes only the null-LockDate final rows; the mark-entry path writes no option or tool
    ''' rows, so there is nothing to remove before them.
    ''' </summary>
    Private Sub MrkEntryUnlock(ByVal tranObj As OleDbTransaction)
        strQry = ("DELETE USAUserPowerFinal.*
                    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                    WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUserPowerFinal.LockDate) Is Null) AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))")
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(strQry, conSchool)
        Else
            cmd = New OleDbCommand(strQry, conSchool, tranObj)
        End If
        cmd.ExecuteNonQuery()
    End Sub
    
    ''' <summary>
    ''' Any error from the setup goes to errorTrap instead of stopping the form.
    ''' </summary>
    Private Sub frmMultipleCourseLocking_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call init()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

   ''' <summary>
   ''' Acts only while the course combo has focus, so changes made by code while another control is
   ''' focused do not reload the dependent combos.
   ''' </summary>
   Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ctrl = cboCourse
                    ' -9998 opens the custom panel with the saved choice ticked; the dependent
                    ' combos are refilled later by the panel's OK or Cancel.
                    If cboCourse.SelectedValue = -9998 Then
                        chkCustomSelectAll.Checked = False
                        listCheck(clscustomarray.Division, cboCourse)
                        showSelectCustom(cboCourse)
                        cmbString = clscustomarray.Division
                        cboCourse.Focus()
                    ElseIf cboCourse.SelectedValue = -9999 Then
                        getCourseId()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        cboCourse.Focus()
                    Else
                        ' A single course drops any custom selection (the split ids, the panel and
                        ' the saved dsCustom row) before the Tag is rebuilt.
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        pnlCustom.Visible = False
                        Call uEnableControls(True, Me.cboCourse, Me.cboTerm, Me.cboAssessment, Me.cboTrial, Me.dtpDate, Me.btnLock, Me.btnUnlock)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Division)
                        getCourseId()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        cboCourse.Focus()
                    End If
                    ' Every course change puts the picker back on the server date.
                    dtpDate.Value = getServerDate()
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                ' Changes where SelectedValue is Nothing are ignored; term and trial are refilled
                ' because both of their queries use the assessment.
                If Me.ActiveControl.Name = "cboAssessment" And cboAssessment.SelectedValue <> Nothing Then
                    getCourseId()
                    fillTerm()
                    fillTrial()
                End If
                ' The picker is reset whenever any control is active, even when the assessment
                ' combo itself does not have focus.
                dtpDate.Value = getServerDate()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
     
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                ' Only the trial list depends on the term.
                If Me.ActiveControl.Name = "cboTerm" And cboTerm.SelectedValue <> Nothing Then
                    getCourseId()
                    fillTrial()
                    dtpDate.Value = getServerDate()
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                ' A trial change refills nothing; it only rebuilds the Tag and resets the picker.
                If Me.ActiveControl.Name = "cboTrial" And cboTrial.SelectedValue <> Nothing Then
                    getCourseId()
                    dtpDate.Value = getServerDate()
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Lock flow for each mode: validate, fetch rows, then delete and insert inside one
    ''' transaction, and refresh. blnTrans is True only from BeginTransaction until just after
    ''' Commit, which tells the Catch whether to roll back.
    ''' </summary>
    Private Sub btnLock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLock.Click
        Dim tranObj As OleDbTransaction = Nothing
        Dim blnTrans As Boolean = False
        Try
            LckStatus = 0
            If DateVisibility = 0 Then
                If DatewiseisValidSave() Then
                    ' No rows for the selection means there is nothing to lock, and no transaction
                    ' is opened.
                    If DatewisegetSubjects() Then
                        Me.Cursor = Cursors.WaitCursor
                        tranObj = conSchool.BeginTransaction() : blnTrans = True
                        ' Delete comes before insert; otherwise the existence checks in
                        ' DatewiseLock would find the old rows and skip writing new ones with the
                        ' current date.
                        DatewiseDelete(tranObj)
                        DatewiseLock(tranObj)
                        tranObj.Commit() : uMsgI("Locked successfully") : refreshForm()
                        blnTrans = False : dtpDate.Value = getServerDate()
                        Me.Cursor = Cursors.Default
                    Else : uMsgE("No data to lock")
                    End If
                End If
            ElseIf DateVisibility = 1 Then
                If MrkEntryisValidSave() Then
                    If MrkEntrygetSubjects() Then
                        Me.Cursor = Cursors.WaitCursor
                        tranObj = conSchool.BeginTransaction() : blnTrans = True
                        MrkEntryDelete(tranObj)
                        MrkEntryLock(tranObj)
                        tranObj.Commit()
                        ' LckStatus stays 0 when MrkEntryLock skipped every row because each
                        ' already had a dated lock.
                        If LckStatus = 1 Then
                            uMsgI("Locked successfully")
                        Else
                            uMsgE("Datewise locking already done")
                        End If
                        refreshForm()
                        blnTrans = False : dtpDate.Value = getServerDate()
                        Me.Cursor = Cursors.Default
                    Else : uMsgE("No data to lock")
                    End If
                End If
            End If
            ' The picker returns to the server date whatever the outcome.
            dtpDate.Value = getServerDate()
        Catch ex As Exception
            ' Rollback undoes every delete and insert of this click.
            If blnTrans = True Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Unlock checks that rows of the current mode's kind exist, asks for confirmation, then
    ''' deletes them in one transaction. MrkEntryisValidSave is the check used in both modes, so the
    ''' date picker is not validated here.
    ''' </summary>
    Private Sub btnUnlock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnlock.Click
        Dim tranObj As OleDbTransaction = Nothing
        Dim blnTrans As Boolean = False
        Try
            If MrkEntryisValidSave() Then
                If DateVisibility = 0 Then
                    ' Only dated locks count here; null-date rows from the mark-entry path are
                    ' neither checked nor deleted.
                    If DatewisechkIfExist() Then
                        If uMsgBoxDatewiseDelete("Multiple Course Locking ") Then
                            Me.Cursor = Cursors.WaitCursor
                            tranObj = conSchool.BeginTransaction() : blnTrans = True
                            DatewiseUnlock(tranObj)
                            tranObj.Commit() : uMsgI("Unlocked successfully") : refreshForm()
                            blnTrans = False : dtpDate.Value = getServerDate()
                        End If
                    Else : uMsgE("No data to unlock")
                    End If
                ElseIf DateVisibility = 1 Then
                    ' Only null-date rows count here; dated locks are left in place.
                    If MrkEntrychkIfExist() Then
                        If uMsgBoxMrkEntryDelete("Multiple Course Locking ") Then
                            Me.Cursor = Cursors.WaitCursor
                            tranObj = conSchool.BeginTransaction() : blnTrans = True
                            MrkEntryUnlock(tranObj)
                            tranObj.Commit() : uMsgI("Unlocked successfully") : refreshForm()
                            blnTrans = False : dtpDate.Value = getServerDate()
                        End If
                    Else : uMsgE("No data to unlock")
                    End If
                End If
                Me.Cursor = Cursors.Default
            End If
            dtpDate.Value = getServerDate()
        Catch ex As Exception
            If blnTrans = True Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads all the combos and drops any custom selection.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus in the same order as the cascade: course, assessment, term, trial.
    ''' </summary>
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboAssessment.Focus()
        End If
    End Sub

    Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub

    Private Sub cboTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = Keys.Enter Then
            ' The picker comes next only on the dated path, where it is visible.
            If DateVisibility = 0 Then
                dtpDate.Focus()
            Else
                btnLock.Focus()
            End If
        End If
    End Sub

    Private Sub dtpDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpDate.KeyDown
        If e.KeyValue = Keys.Enter Then btnLock.Focus()
    End Sub

    ''' <summary>
    ''' Ticks or clears every list row to match the box unless chkLod is 1, then resets chkLod to 0
    ''' in either case.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True
                    Next
                Else
                    For i = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the panel: with ids checked, the saved row for the key is replaced and the Tag
    ''' rebuilt from it; with none checked, the combo goes to -9999 and the saved row is dropped.
    ''' The panel then closes and the dependent combos refill from the new Tag.
    ''' </summary>
    Private Sub btnCustomOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomOK.Click
        customOKk()
        If index > 0 Then
            If cmbString = clscustomarray.Division Then
                contentDelete(clscustomarray.Division)
                customAdd(clscustomarray.Division, strarray)
                ' getCourseId picks up customCourseId here only while the combo is still on -9998.
                getCourseId()
            End If
        Else
            ctrl.SelectedValue = -9999
            getCourseId()
            If cmbString = clscustomarray.Division Then
                contentDelete(clscustomarray.Division)
            End If
        End If
        ' With select-all ticked, the combo is set to -9998.
        If chkCustomSelectAll.Checked Then
            ctrl.SelectedValue = -9998
        End If
        ctrl.Focus()
        pnlCustom.Visible = False
        ' The combos are refilled after the Tag is final, in cascade order.
        fillAssessment()
        fillTerm()
        fillTrial()
        Call uEnableControls(True, Me.cboCourse, Me.cboTerm, Me.cboAssessment, Me.cboTrial, Me.dtpDate, Me.btnLock, Me.btnUnlock)
    End Sub

    ''' <summary>
    ''' Closes the panel without saving. When a saved row exists for cmbString (flag 1), the earlier
    ''' custom choice stays in force; otherwise the combo goes to -9999 and the Tag is rebuilt from
    ''' all courses.
    ''' </summary>
    Private Sub btnCustomCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False
        Call uEnableControls(True, Me.cboCourse, Me.cboTerm, Me.cboAssessment, Me.cboTrial, Me.dtpDate, Me.btnLock, Me.btnUnlock)
        Dim flag As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                ' Column 0 is Name.
                If dsCustom.Tables(0).Rows(i)(0) = cmbString Then
                    flag = 1
                End If
            Next
        Else
            ' With no saved rows at all, the combo is reset here, and flag stays 0 so the block
            ' below runs as well.
            cboCourse.SelectedValue = -9999
        End If
        If flag = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Division Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Division)
                End If
            End If
            ctrl.SelectedValue = -9999
            getCourseId()
        End If
        chkCustomSelectAll.Checked = False
        fillAssessment()
        fillTerm()
        fillTrial()
        Call uEnableControls(True, Me.cboCourse, Me.cboTerm, Me.cboAssessment, Me.cboTrial, Me.dtpDate, Me.btnLock, Me.btnUnlock)
    End Sub

    ''' <summary>
    ''' Keeps the select-all box in step with the rows. ItemCheck fires before the change is
    ''' applied, so the row being changed is judged by e.NewValue and the others by their Checked
    ''' state.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            Dim i As Integer
            For i = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    If e.NewValue = CheckState.Unchecked Then
                        ' chkLod set to 1 stops the select-all handler from clearing every row
                        ' when the box is cleared here.
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit For
                    End If
                ElseIf lstCustom.Items(i).Checked = False Then
                    chkLod = 1
                    chkCustomSelectAll.Checked = False
                    chkLod = 0
                    Exit For
                End If
            Next
            ' i equals the row count only when the loop ran to the end without Exit For, meaning
            ' every row is or is about to be checked. Example: three rows, two checked, the third
            ' being checked: no exit, i = 3, and the box is ticked.
            If i = lstCustom.Items.Count Then
                chkCustomSelectAll.Checked = True
                chkLod = 0
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

  
End Class
