''' <summary>
''' Lets a user lock, temporarily unlock or remove the lock on mark entry for a course, assessment,
''' term and trial, either for one division and subject or for every listed division and subject.
''' Choosing a value in a combo box cascades through the fill methods. Each one narrows the next
''' list with a SQL filter built from the current selections, and fillGrid then shows the matching
''' USAUserPowerFinal rows that have no LockDate. The Lock, Unlock and Temp buttons each open one
''' transaction on conSchool, call lock, Unlock or Unlock_Temp, commit, and reload the grid. Those
''' three methods share the form-level FinalId, which isExistingRecord1 overwrites with the id of a
''' matching row so that the later save or delete targets that row, and divstatus, which records
''' whether any division already carries a dated lock.
''' </summary>
Public Class frmMarkEntryLocking
    ''' <summary>
    ''' Grid column indexes used by clrGrid, fillGrid and the painting handlers; index 2 (cxTrial)
    ''' comes before cxSubject, matching the header order set in initGrid.
    ''' </summary>
    Const cxFinalId As Byte = 0 'dgv
    Const cxDivision As Byte = 1 'dgv
    Const cxSubject As Byte = 3 'dgv
    Const cxTrial As Byte = 2 'dgv
    Const cxStatus As Byte = 4 'dgv
    ''' <summary>
    ''' Result of the most recent fillGrid query; btnUnlock_Click reads its row count to decide
    ''' whether there is anything to unlock, so it must be refreshed before that button is used.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Row id shared by lock, Unlock, Unlock_Temp, delete and isExistingRecord1: reserved ids and
    ''' matched row ids are both written here, and the value is then used in the "FinalId=" where
    ''' clauses; refreshForm resets it to -1.
    ''' </summary>
    Private FinalId As Long
    Dim chkLod, flagload As Int32
    Private ctrl As ComboBox
    Private index As Integer
    Dim strarray(50) As Integer
    Dim clscustomarray As New clsCustomArray
    Private cmbString As String
    Private subids As String
    Dim arrayId As Array
    Private OldCourseId As Long
    ''' <summary>
    ''' Set to 1 by the all-divisions pre-check in lock, Unlock and Unlock_Temp when any division
    ''' has a row with a LockDate; each of those methods resets it to 0 first.
    ''' </summary>
    Dim divstatus As Integer

#Region "CustomMethods"

    ''' <summary>
    ''' Called once from the Load handler; sets the form icon and then resets every list and the
    ''' grid.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds the term list from trials defined for the chosen course and assessment, sorted by
    ''' TermOrder; without both selections it runs the same kind of query with "1=2" so the list is
    ''' rebound with no rows.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        ' -99999 is the value isValidSave treats as "nothing chosen", so terms are loaded only
        ' once course and assessment are both real selections.
        If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName",
                   "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where " _
                    & " USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue _
                    & " and USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName",
                   "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2",
                    cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Loads the divisions of the chosen course ordered by SlOrder; the lock methods later walk
    ''' these items when the division selection is -9999.
    ''' </summary>
    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()

        ' Both a -99999 course and a course with no selected value fall through to the empty "1=2"
        ' query.
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, True,
                          False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Picks one of three subject queries: fully filtered by course, assessment, trial and term;
    ''' filtered by course only; or empty. For example, with course and assessment chosen but trial
    ''' still -99999, the course-only query runs and lists every subject that has any trial in that
    ''' course.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()

        ' All four of course, assessment, trial and term must differ from -99999 for the narrowest
        ' query; the lock methods then loop over exactly these subjects when the subject selection
        ' is -9999.
        If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 And cboTerm.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName",
             "USASubjectMaster INNER JOIN (USACoursePart INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId " _
             & "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & "And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue & " and USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)

        ElseIf cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ' Course is known but some later selection is missing, so subjects are filtered by
            ' course alone; DISTINCT collapses the repeats the trial joins produce.
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName",
             "USASubjectMaster INNER JOIN (USACoursePart INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId " _
             & "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ' No course selected: the "1=2" filter keeps the list bound but empty.
            ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName",
                          "USASubjectMaster INNER JOIN (USACoursePart INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId " _
                          & "WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        End If
    End Sub
    ''' <summary>
    ''' Lists the distinct assessments attached to any subject of the chosen course, showing
    ''' AssessmentShort; empty when no course is chosen.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()

        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort",
                        " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Lists the distinct trials for the chosen course, assessment and term; any missing selection
    ''' gives the empty "1=2" list.
    ''' </summary>
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()

        If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName",
                        "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " _
                       & "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, True, False, False, 2, "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName",
                        "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " _
                        & "WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Asks for confirmation before an unlock; DefaultButton2 makes No the default, so pressing
    ''' Enter cancels, and the function returns True only when Yes is clicked.
    ''' </summary>
    Function uMsgBoxDelete(DeleteName As String) As Boolean
        If MsgBox("Are you sure you want to Unlock ?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm Mark Entry Locking  Unlock") = MsgBoxResult.Yes Then
            uMsgBoxDelete = True
        Else
            uMsgBoxDelete = False
        End If
    End Function
    ''' <summary>
    ''' Full reset used on load and by the Refresh button: clears the shared row id, reloads the
    ''' course list, empties the dependent lists, rebuilds the grid columns and shows twenty blank
    ''' rows.
    ''' </summary>
    Private Sub refreshForm()
        FinalId = -1
        initCombo()
        clrGrid()


        cboCourse.Tag = Nothing

        RefreshGrid()

    End Sub
    ''' <summary>
    ''' Only the course list is loaded with data; every dependent list is rebound to a "1=2" query
    ''' so that it is empty until a course is chosen.
    ''' </summary>
    Private Sub initCombo(Optional wMsg As String = "")
        cboCourse.DataSource = Nothing
        ' All courses ordered by CourseOrder; this is the only list that does not depend on
        ' another selection.
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False,
                       False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ' Clearing DataSource before Items.Clear is needed because a ComboBox with a DataSource
        ' does not allow its Items to be cleared directly.
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)


        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2", cboSubject, conSchool, False,
                      False, True, False, False, "2", "Asc", "", Nothing)

        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentName", "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "TrialName", Nothing)

        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ucboFillBySort("USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)

    End Sub
    ''' <summary>
    ''' Removes all columns and rows, recreates the columns through initGrid, adds one row and makes
    ''' the display columns read-only so that users cannot edit the lock status in the grid.
    ''' </summary>
    Private Sub clrGrid()
        With dgvMarkEntryLocking
            .Columns.Clear()
            .Rows.Clear()

            initGrid()
            .Rows.Add()

            ' Column cxFinalId is left editable here; only the four text columns are locked.
            .Columns(cxTrial).ReadOnly = True
            .Columns(cxDivision).ReadOnly = True
            .Columns(cxStatus).ReadOnly = True
            .Columns(cxSubject).ReadOnly = True
        End With
    End Sub
    ''' <summary>
    ''' Defines the five columns, their relative widths, left alignment of the division column, and
    ''' bold headers; sorting is turned off because the merged-cell painting relies on rows staying
    ''' in query order.
    ''' </summary>
    Private Sub initGrid()
        With dgvMarkEntryLocking
            ' Column index 2 is headed "Assessment" but fillGrid puts the trial name into it
            ' through cxTrial.
            Call uDgdfillHeader(dgvMarkEntryLocking, {"FinalId", "Division", "Assessment", "Subject", "Status"})
            Call uDgdSetColumnWidthAuto(dgvMarkEntryLocking, {0, 2, 3, 3, 2})
            Call udgdColumnAlign(dgvMarkEntryLocking, DataGridViewContentAlignment.MiddleLeft, {cxDivision})
            Call udgdColumnNotSortable(dgvMarkEntryLocking, {cxDivision, cxSubject, cxStatus, cxTrial})
            dgvMarkEntryLocking.ColumnHeadersDefaultCellStyle.Font = New Font(DefaultFont, FontStyle.Bold)
        End With
    End Sub
    ''' <summary>
    ''' Clears all rows and adds twenty blank ones, so the grid keeps a fixed visible height even
    ''' before any data is loaded.
    ''' </summary>
    Private Sub RefreshGrid()
        With dgvMarkEntryLocking
            .Rows.Clear()
            ' This overload adds the given number of empty rows in a single call.
            .Rows.Add(20)

        End With
    End Sub
    ''' <summary>
    ''' Queries USAUserPowerFinal rows for the chosen course, joined to division, subject and trial,
    ''' applies whichever optional filters are selected, and copies them into the grid. The result
    ''' is also kept in the form-level dt for btnUnlock_Click.
    ''' </summary>
    Private Sub fillGrid()

        Dim strSQL As String
        Dim wSqlSelect As String
        ' Every query starts with LockDate IS NULL, so rows that already have a dated lock never
        ' appear in the grid.
        Dim wUnlocked As String = " AND LockDate IS NULL "
        dt.Clear()

        getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                    "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, conSchool, Nothing)

        ' Each filter is appended only for a real selection; for example, trial 4 and term 2 give
        ' " AND LockDate IS NULL  And USATrialMaster.TrialId =4 And USACourseSubjectTrial.TermId
        ' =2".
        If cboTrial.SelectedValue <> -99999 Then
            wUnlocked = wUnlocked & " And USATrialMaster.TrialId =" & cboTrial.SelectedValue
        End If
        If cboTerm.SelectedValue <> -99999 Then
            wUnlocked = wUnlocked & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue
        End If

        If cboAssessment.SelectedValue <> -99999 Then
            wUnlocked = wUnlocked & " And USACourseSubjectAssessment.AssessmentId =" & cboAssessment.SelectedValue
        End If

        ' Subject and division filters are skipped when the selection is -9999, which is the value
        ' the lock methods treat as every listed entry.
        If cboSubject.SelectedValue <> -9999 Then
            wUnlocked = wUnlocked & " And USAUserPowerFinal.CourseSubjectId = " & cboSubject.SelectedValue
        End If
        If cboDivision.SelectedValue <> -9999 Then
            wUnlocked = wUnlocked & " And Divisions.DivisionId = " & cboDivision.SelectedValue
        End If

        ' Switch maps Finalised 'Y' to "Locked" and 'T' to "Temporarily Unlocked" and yields Null
        ' for any other value, which ToString later turns into an empty cell. Ordering by division
        ' then subject keeps equal divisions on adjacent rows, which the cell painting needs to
        ' merge them.
        strSQL = "Select Divisions.Description, FinalId, SubjectName, Switch(Finalised ='Y','Locked',Finalised ='T','Temporarily Unlocked' ) AS Finalised,USATrialMaster.TrialName " _
                    & "FROM ((USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN (USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " _
                    & "INNER JOIN (Divisions INNER JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " _
                    & "ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId) INNER JOIN USACourseSubjectAssessment ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " _
                    & "AND (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) where USACoursePart.CourseId=" & cboCourse.SelectedValue & wUnlocked _
                    & " ORDER BY Divisions.SlOrder, USACourseSubject.SlOrder "

        ' Replaces the shared dt, so btnUnlock_Click sees this result from now on.
        dt = getDataTable(strSQL, Nothing, Nothing)
        dgvMarkEntryLocking.Rows.Clear()
        ' The grid is reset to twenty blank rows before copying, so short results still fill the
        ' visible area.
        dgvMarkEntryLocking.Rows.Add(20)
        For wRow = 0 To dt.Rows.Count - 1
            ' Rows beyond the first twenty are appended one at a time; for example, 25 result rows
            ' add five more rows, giving indexes 20 to 24.
            If wRow >= dgvMarkEntryLocking.Rows.Count Then
                dgvMarkEntryLocking.Rows.Add()
            End If

            ' FinalId is copied as its raw value, while the text columns use ToString so that
            ' database nulls show as empty text.
            dgvMarkEntryLocking.Rows(wRow).Cells(cxFinalId).Value = dt.Rows(wRow)("FinalId")
            dgvMarkEntryLocking.Rows(wRow).Cells(cxDivision).Value = dt.Rows(wRow)("Description").ToString
            dgvMarkEntryLocking.Rows(wRow).Cells(cxSubject).Value = dt.Rows(wRow)("SubjectName").ToString

            dgvMarkEntryLocking.Rows(wRow).Cells(cxStatus).Value = dt.Rows(wRow)("Finalised").ToString
            dgvMarkEntryLocking.Rows(wRow).Cells(cxTrial).Value = dt.Rows(wRow)("TrialName").ToString
        Next

    End Sub

    ''' <summary>
    ''' Writes Finalised 'Y' rows into USAUserPowerFinal inside the caller's transaction. It covers
    ''' one division and one subject, one division and every listed subject, or every listed
    ''' division with one subject or with every listed subject. Each target row is inserted when no
    ''' row matches on subject, trial link and division, and updated otherwise.
    ''' </summary>
    Private Sub lock(tranObj As OleDb.OleDbTransaction)
        Dim htabField As New Hashtable
        Dim dtt As New DataTable
        Dim dt As New DataTable
        Dim isModify As Boolean = False
        divstatus = 0
        ' The status value passed through strSQL; the other fields are added per target row below.
        htabField.Add("Finalised", strSQL("Y"))
        ' A division selection of -9999 takes the Else branch, which loops over every division in
        ' the list.
        If cboDivision.SelectedValue <> -9999 Then
            htabField.Add("DivisionId", cboDivision.SelectedValue)
            If cboSubject.SelectedValue <> -9999 Then
                ' Finds the CourseSubjectTrialId linking the chosen trial, assessment, term and
                ' subject; this id identifies the row in USAUserPowerFinal together with subject
                ' and division.
                Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                    "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & cboSubject.SelectedValue, conSchool, tranObj)
                ' Hashtable.Add throws on a duplicate key, so each key is removed first (a no-op
                ' when absent); the same pattern lets the loops below reuse one hashtable.
                htabField.Remove("CourseSubjectTrialId")
                htabField.Add("CourseSubjectTrialId", CID)
                htabField.Add("CourseSubjectId", cboSubject.SelectedValue)
                htabField.Remove("FinalId")
                ' A fresh id is reserved before the existence check and stored in the hashtable,
                ' so a new row gets it on insert.
                FinalId = getNewUnreservedId("FinalId ", "USAUserPowerFinal", conSchool, tranObj)
                htabField.Add("FinalId", FinalId)
                ' When a row matches, isExistingRecord1 replaces FinalId with that row's id, so
                ' the update below targets the existing row while the hashtable still holds the
                ' reserved id.
                If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & cboDivision.SelectedValue, tranObj) Then
                    isModify = True
                Else
                    isModify = False
                End If
                ' Re-reads the same row to inspect its LockDate; the save happens only if that
                ' column is empty or no row exists.
                dt = getDataTable("SELECT FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate FROM USAUserPowerFinal WHERE (CourseSubjectId = " & cboSubject.SelectedValue & ") AND (CourseSubjectTrialId =" & CID & ") AND (DivisionId = " & cboDivision.SelectedValue & ")", conSchool, tranObj)
                If dt.Rows.Count > 0 Then
                    ' A non-empty LockDate means a date-based lock already exists, so nothing is
                    ' written.
                    If uNullStr(dt.Rows(0)("LockDate")) <> "" Then
                        uMsgE("Datewise locking of subject or sub subject is already done")
                        ' lock returns normally, so btnLock_Click still commits the transaction;
                        ' in this branch nothing has been written yet.
                        Exit Sub
                    End If
                    ' An empty where clause inserts; "FinalId=" plus the matched id updates. Both
                    ' sides of the row-count test save in the same way and differ only in the
                    ' LockDate check.
                    If Not isModify Then
                        saveRecords("USAUserPowerFinal", htabField, "", conSchool, tranObj)
                    Else
                        saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                    End If
                Else
                    If Not isModify Then
                        saveRecords("USAUserPowerFinal", htabField, "", conSchool, tranObj)
                    Else
                        saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                    End If
                End If
            Else
                ' Before any write, any row for this division and trial that has a LockDate blocks
                ' the whole operation, whatever its subject, term or assessment.
                dt = getDataTable("SELECT USAUserPowerFinal.*, Courses.CourseID, USACourseSubjectTrial.TrialId" & vbCrLf _
                & "FROM USACourseSubjectTrial INNER JOIN (USACourseSubject INNER JOIN ((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId" & vbCrLf _
                & "WHERE (((USAUserPowerFinal.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ")) AND LockDate IS NOT NULL", conSchool, tranObj)
                If dt.Rows.Count > 0 Then
                    uMsgE("Datewise locking of subject or sub subject is already done")
                    Exit Sub
                End If
                ' The loop starts at index 1, so the first entry of the subject list is never
                ' processed.
                For i = 1 To cboSubject.Items.Count - 1
                    htabField.Remove("CourseSubjectId")
                    Dim drv As DataRowView = CType(cboSubject.Items(i), DataRowView)
                    ' Each list item is a DataRowView whose Id column holds the CourseSubjectId
                    ' bound by fillSubject.
                    htabField.Add("CourseSubjectId", drv("Id"))
                    htabField.Remove("FinalId")
                    FinalId = getNewUnreservedId("FinalId ", "USAUserPowerFinal", conSchool, tranObj)
                    htabField.Add("FinalId", FinalId)
                    Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                     "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & drv("Id"), conSchool, tranObj)
                    htabField.Remove("CourseSubjectTrialId")
                    htabField.Add("CourseSubjectTrialId", CID)
                    ' Same insert-or-update choice as the single-subject case, but there is no
                    ' per-row LockDate check here; the division-level pre-check has already
                    ' covered this division and trial.
                    If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & drv("Id") & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & cboDivision.SelectedValue, tranObj) Then
                        isModify = True
                    Else
                        isModify = False
                    End If

                    If Not isModify Then
                        saveRecords("USAUserPowerFinal", htabField, "", conSchool, tranObj)
                    Else
                        saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                    End If
                Next
            End If


        Else
            ' First pass over all divisions (from index 1) only detects dated locks, so that no
            ' row is written when any division is blocked.
            For j As Integer = 1 To cboDivision.Items.Count - 1
                Dim drv As DataRowView = CType(cboDivision.Items(j), DataRowView)
                dt = getDataTable("SELECT USAUserPowerFinal.*, Courses.CourseID, USACourseSubjectTrial.TrialId" & vbCrLf _
               & "FROM USACourseSubjectTrial INNER JOIN (USACourseSubject INNER JOIN ((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId" & vbCrLf _
               & "WHERE (((USAUserPowerFinal.DivisionId)=" & drv("Id") & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ")) AND LockDate IS NOT NULL", conSchool, tranObj)
                ' One blocked division is enough; the loop continues but the flag stays 1.
                If dt.Rows.Count > 0 Then
                    divstatus = 1
                End If
            Next
            ' Stops before the write pass, so a blocked division prevents changes in every
            ' division.
            If divstatus = 1 Then
                uMsgE("Datewise locking of subject or sub subject is already done")
                Exit Sub
            End If
            ' Second pass: writes rows for each listed division, reusing the hashtable by swapping
            ' the DivisionId key.
            For k As Integer = 1 To cboDivision.Items.Count - 1
                Dim drv As DataRowView = CType(cboDivision.Items(k), DataRowView)
                htabField.Remove("DivisionId")
                htabField.Add("DivisionId", drv("Id"))
                ' Subject -9999 means every listed subject in every listed division; for example,
                ' 3 divisions and 5 subjects beyond index 0 give 15 insert-or-update rounds.
                If cboSubject.SelectedValue = -9999 Then

                    For i = 1 To cboSubject.Items.Count - 1
                        htabField.Remove("CourseSubjectId")
                        Dim drvs As DataRowView = CType(cboSubject.Items(i), DataRowView)
                        htabField.Add("CourseSubjectId", drvs("Id"))
                        htabField.Remove("FinalId")
                        FinalId = getNewUnreservedId("FinalId ", "USAUserPowerFinal", conSchool, tranObj)
                        htabField.Add("FinalId", FinalId)
                        Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                        "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & drvs("Id"), conSchool, tranObj)
                        htabField.Remove("CourseSubjectTrialId")
                        htabField.Add("CourseSubjectTrialId", CID)
                        If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & drvs("Id") & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & drv("Id"), tranObj) Then

                            isModify = True
                        Else

                            isModify = False
                        End If

                        If Not isModify Then

                            saveRecords("USAUserPowerFinal", htabField, "", conSchool, tranObj)
                        Else

                            saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                        End If
                    Next
                Else
                    ' One chosen subject across all listed divisions; a new id is reserved per
                    ' division before the existence check.
                    htabField.Remove("FinalId")
                    FinalId = getNewUnreservedId("FinalId ", "USAUserPowerFinal", conSchool, tranObj)
                    htabField.Add("FinalId", FinalId)
                    htabField.Remove("CourseSubjectId")
                    htabField.Add("CourseSubjectId", cboSubject.SelectedValue)
                    Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                    "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & cboSubject.SelectedValue, conSchool, tranObj)
                    htabField.Remove("CourseSubjectTrialId")
                    htabField.Add("CourseSubjectTrialId", CID)

                    If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & drv("Id"), tranObj) Then
                        isModify = True
                    Else
                        isModify = False
                    End If
                    dt = getDataTable("SELECT FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate FROM USAUserPowerFinal WHERE (CourseSubjectId = " & cboSubject.SelectedValue & ") AND (CourseSubjectTrialId =" & CID & ") AND (DivisionId = " & drv("Id") & ")", conSchool, tranObj)
                    If dt.Rows.Count > 0 Then
                        If uNullStr(dt.Rows(0)("LockDate")) <> "" Then
                            uMsgE("Datewise locking of subject or sub subject is already done")
                            ' Divisions handled in earlier rounds have already been saved, and
                            ' because lock returns normally those rows are committed by
                            ' btnLock_Click.
                            Exit Sub
                        End If
                        If Not isModify Then
                            saveRecords("USAUserPowerFinal", htabField, "", conSchool, tranObj)
                        Else

                            saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                        End If
                    Else
                        If Not isModify Then
                            saveRecords("USAUserPowerFinal", htabField, "", conSchool, tranObj)
                        Else

                            saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                        End If

                    End If

                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Removes lock rows for the selected scope inside the caller's transaction, using the same
    ''' three scopes as lock. Matched rows are deleted rather than updated; when no row matches,
    ''' nothing happens.
    ''' </summary>
    Private Sub Unlock(tranObj As OleDb.OleDbTransaction)
        Dim htabField As New Hashtable
        Dim dtt As New DataTable
        Dim dt As New DataTable
        Dim isModify As Boolean = False
        divstatus = 0
        ' The hashtable fields are filled as in lock, but only deleteRecords with a FinalId where
        ' clause acts on the database here.
        htabField.Add("Finalised", strSQL("T"))
        If cboDivision.SelectedValue <> -9999 Then
            htabField.Add("DivisionId", cboDivision.SelectedValue)
            If cboSubject.SelectedValue <> -9999 Then
                htabField.Add("CourseSubjectId", cboSubject.SelectedValue)
                htabField.Remove("FinalId")
                ' A new id is reserved even though nothing is inserted; the existence check below
                ' replaces FinalId with the matched row's id when one exists.
                FinalId = getNewUnreservedId("FinalId ", "USAUserPowerFinal", conSchool, tranObj)
                htabField.Add("FinalId", FinalId)
                Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                    "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & cboSubject.SelectedValue, conSchool, tranObj)
                htabField.Remove("CourseSubjectTrialId")
                htabField.Add("CourseSubjectTrialId", CID)
                ' isModify is True only when a row exists, and only then is a delete issued, so
                ' FinalId always refers to a row found in this transaction.
                If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & cboDivision.SelectedValue, tranObj) Then
                    isModify = True
                Else
                    isModify = False
                End If

                dt = getDataTable("SELECT FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate FROM USAUserPowerFinal WHERE (CourseSubjectId = " & cboSubject.SelectedValue & ") AND (CourseSubjectTrialId =" & CID & ") AND (DivisionId = " & cboDivision.SelectedValue & ")", conSchool, tranObj)
                If dt.Rows.Count > 0 Then
                    If uNullStr(dt.Rows(0)("LockDate")) <> "" Then
                        uMsgE("Date wise locking is already done")
                        Exit Sub
                    End If
                    ' Reached only when the row has no LockDate, so date-locked rows are never
                    ' deleted.
                    If isModify Then

                        deleteRecords("USAUserPowerFinal", "FinalId=" & FinalId, conSchool, tranObj)
                    End If
                End If

            Else
                ' Any dated lock for this division and trial blocks the whole subject loop, as in
                ' lock.
                dt = getDataTable("SELECT USAUserPowerFinal.*, Courses.CourseID, USACourseSubjectTrial.TrialId" & vbCrLf _
                & "FROM USACourseSubjectTrial INNER JOIN (USACourseSubject INNER JOIN ((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId" & vbCrLf _
                & "WHERE (((USAUserPowerFinal.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ")) AND LockDate IS NOT NULL", conSchool, tranObj)
                If dt.Rows.Count > 0 Then
                    uMsgE("Datewise locking of subject or sub subject is already done")
                    Exit Sub
                End If
                ' Subjects are taken from index 1 onward; each matched row is deleted by the id
                ' isExistingRecord1 found.
                For i = 1 To cboSubject.Items.Count - 1
                    htabField.Remove("CourseSubjectId")
                    Dim drv As DataRowView = CType(cboSubject.Items(i), DataRowView)
                    htabField.Add("CourseSubjectId", drv("Id"))
                    htabField.Remove("FinalId")
                    FinalId = getNewUnreservedId("FinalId ", "USAUserPowerFinal", conSchool, tranObj)
                    htabField.Add("FinalId", FinalId)
                    Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                    "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & drv("Id"), conSchool, tranObj)
                    htabField.Remove("CourseSubjectTrialId")
                    htabField.Add("CourseSubjectTrialId", CID)
                    If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & drv("Id") & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & cboDivision.SelectedValue, tranObj) Then
                        isModify = True
                    Else
                        isModify = False
                    End If
                    ' Rows are deleted here without a per-row LockDate check; the division-level
                    ' pre-check is the only guard.
                    If isModify Then
                        deleteRecords("USAUserPowerFinal", "FinalId=" & FinalId, conSchool, tranObj)
                    End If
                Next
            End If

        Else
            ' The first pass only sets divstatus; nothing is deleted when any division has a dated
            ' lock.
            For j As Integer = 1 To cboDivision.Items.Count - 1
                Dim drv As DataRowView = CType(cboDivision.Items(j), DataRowView)
                dt = getDataTable("SELECT USAUserPowerFinal.*, Courses.CourseID, USACourseSubjectTrial.TrialId" & vbCrLf _
               & "FROM USACourseSubjectTrial INNER JOIN (USACourseSubject INNER JOIN ((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId" & vbCrLf _
               & "WHERE (((USAUserPowerFinal.DivisionId)=" & drv("Id") & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ")) AND LockDate IS NOT NULL", conSchool, tranObj)
                If dt.Rows.Count > 0 Then
                    divstatus = 1
                End If
            Next
            If divstatus = 1 Then
                uMsgE("Datewise locking of subject or sub subject is already done")
                Exit Sub
            End If
            ' The second pass deletes per division, first across every listed subject or else for
            ' the one chosen subject.
            For k As Integer = 1 To cboDivision.Items.Count - 1
                Dim drv As DataRowView = CType(cboDivision.Items(k), DataRowView)
                htabField.Remove("DivisionId")
                htabField.Add("DivisionId", drv("Id"))
                If cboSubject.SelectedValue = -9999 Then

                    For i = 1 To cboSubject.Items.Count - 1
                        htabField.Remove("CourseSubjectId")
                        Dim drvs As DataRowView = CType(cboSubject.Items(i), DataRowView)
                        htabField.Add("CourseSubjectId", drvs("Id"))
                        htabField.Remove("FinalId")
                        FinalId = getNewUnreservedId("FinalId ", "USAUserPowerFinal", conSchool, tranObj)
                        htabField.Add("FinalId", FinalId)
                        Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                        "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & drvs("Id"), conSchool, tranObj)
                        htabField.Remove("CourseSubjectTrialId")
                        htabField.Add("CourseSubjectTrialId", CID)
                        If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & drvs("Id") & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & drv("Id"), tranObj) Then
                            isModify = True
                        Else
                            isModify = False
                        End If
                        ' Per row, the LockDate is checked before deletion in this all-divisions,
                        ' all-subjects case.
                        dt = getDataTable("SELECT FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate FROM USAUserPowerFinal WHERE (CourseSubjectId = " & drvs("Id") & ") AND (CourseSubjectTrialId =" & CID & ") AND (DivisionId = " & drv("Id") & ")", conSchool, tranObj)
                        If dt.Rows.Count > 0 Then
                            If uNullStr(dt.Rows(0)("LockDate")) <> "" Then
                                uMsgE("Date wise locking is already done")
                                ' Exit For leaves only the subject loop; processing continues with
                                ' the next division, and earlier deletions remain in the
                                ' transaction.
                                Exit For
                            End If
                            If isModify Then
                                deleteRecords("USAUserPowerFinal", "FinalId=" & FinalId, conSchool, tranObj)
                            End If
                        End If
                    Next
                Else
                    htabField.Remove("FinalId")
                    FinalId = getNewUnreservedId("FinalId ", "USAUserPowerFinal", conSchool, tranObj)
                    htabField.Add("FinalId", FinalId)
                    htabField.Remove("CourseSubjectId")
                    htabField.Add("CourseSubjectId", cboSubject.SelectedValue)
                    Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                    "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & cboSubject.SelectedValue, conSchool, tranObj)
                    htabField.Remove("CourseSubjectTrialId")

                    htabField.Add("CourseSubjectTrialId", CID)
                    If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & drv("Id"), tranObj) Then
                        isModify = True
                    Else
                        isModify = False
                    End If
                    dt = getDataTable("SELECT FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate FROM USAUserPowerFinal WHERE (CourseSubjectId = " & cboSubject.SelectedValue & ") AND (CourseSubjectTrialId =" & CID & ") AND (DivisionId = " & drv("Id") & ")", conSchool, tranObj)
                    If dt.Rows.Count > 0 Then
                        ' The message is shown but the loop carries on to the next division
                        ' instead of stopping.
                        If uNullStr(dt.Rows(0)("LockDate")) <> "" Then
                            uMsgE("Date wise locking is already done")
                        ElseIf isModify Then
                            deleteRecords("USAUserPowerFinal", "FinalId=" & FinalId, conSchool, tranObj)
                        End If
                    End If

                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Marks existing rows as temporarily unlocked by updating Finalised to 'T', using the same
    ''' scopes and LockDate checks as lock. It never inserts: a combination with no row is left
    ''' untouched.
    ''' </summary>
    Private Sub Unlock_Temp(tranObj As OleDb.OleDbTransaction)
        Dim htabField As New Hashtable
        Dim dtt As New DataTable
        Dim dt As New DataTable
        Dim isModify As Boolean = False
        divstatus = 0
        ' 'T' is the code fillGrid displays as "Temporarily Unlocked".
        htabField.Add("Finalised", strSQL("T"))
        If cboDivision.SelectedValue <> -9999 Then
            htabField.Add("DivisionId", cboDivision.SelectedValue)
            If cboSubject.SelectedValue <> -9999 Then
                htabField.Add("CourseSubjectId", cboSubject.SelectedValue)
                ' No id is reserved here and FinalId is not put in the hashtable, so the update
                ' changes only status, division, subject and trial link; FinalId in the where
                ' clause comes from isExistingRecord1.
                htabField.Remove("FinalId")
                Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                    "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & cboSubject.SelectedValue, conSchool, tranObj)
                htabField.Remove("CourseSubjectTrialId")
                htabField.Add("CourseSubjectTrialId", CID)
                ' When nothing matches, FinalId keeps whatever value it had before, but isModify
                ' stays False, so no update uses it.
                If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & cboDivision.SelectedValue, tranObj) Then
                    isModify = True
                Else
                    isModify = False
                End If
                dt = getDataTable("SELECT FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate FROM USAUserPowerFinal WHERE (CourseSubjectId = " & cboSubject.SelectedValue & ") AND (CourseSubjectTrialId =" & CID & ") AND (DivisionId = " & cboDivision.SelectedValue & ")", conSchool, tranObj)
                If dt.Rows.Count > 0 Then
                    If uNullStr(dt.Rows(0)("LockDate")) <> "" Then
                        uMsgE("Date wise locking is already done")
                        Exit Sub
                    End If
                    ' The update runs only for an existing row without a LockDate.
                    If isModify Then

                        saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                    End If
                End If

            Else
                dt = getDataTable("SELECT USAUserPowerFinal.*, Courses.CourseID, USACourseSubjectTrial.TrialId" & vbCrLf _
                & "FROM USACourseSubjectTrial INNER JOIN (USACourseSubject INNER JOIN ((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId" & vbCrLf _
                & "WHERE (((USAUserPowerFinal.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ")) AND LockDate IS NOT NULL", conSchool, tranObj)
                If dt.Rows.Count > 0 Then
                    uMsgE("Datewise locking of subject or sub subject is already done")
                    Exit Sub
                End If
                ' Subjects from index 1 onward; each existing row is updated in turn.
                For i = 1 To cboSubject.Items.Count - 1
                    htabField.Remove("CourseSubjectId")
                    Dim drv As DataRowView = CType(cboSubject.Items(i), DataRowView)
                    htabField.Add("CourseSubjectId", drv("Id"))
                    htabField.Remove("FinalId")
                    Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                    "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & drv("Id"), conSchool, tranObj)
                    htabField.Remove("CourseSubjectTrialId")
                    htabField.Add("CourseSubjectTrialId", CID)
                    If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & drv("Id") & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & cboDivision.SelectedValue, tranObj) Then
                        isModify = True
                    Else
                        isModify = False
                    End If
                    dt = getDataTable("SELECT FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate FROM USAUserPowerFinal WHERE (CourseSubjectId = " & drv("Id") & ") AND (CourseSubjectTrialId =" & CID & ") AND (DivisionId = " & cboDivision.SelectedValue & ")", conSchool, tranObj)
                    If dt.Rows.Count > 0 Then
                        If uNullStr(dt.Rows(0)("LockDate")) <> "" Then
                            uMsgE("Date wise locking is already done")
                            ' Exit Sub ends the whole method, and the subjects already updated are
                            ' committed by btnTemp_Click.
                            Exit Sub
                        End If
                        If isModify Then
                            saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                        End If
                    End If
                Next
            End If

        Else
            For j As Integer = 1 To cboDivision.Items.Count - 1
                Dim drv As DataRowView = CType(cboDivision.Items(j), DataRowView)
                dt = getDataTable("SELECT USAUserPowerFinal.*, Courses.CourseID, USACourseSubjectTrial.TrialId" & vbCrLf _
               & "FROM USACourseSubjectTrial INNER JOIN (USACourseSubject INNER JOIN ((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USAUserPowerFinal ON Divisions.DivisionId = USAUserPowerFinal.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId" & vbCrLf _
               & "WHERE (((USAUserPowerFinal.DivisionId)=" & drv("Id") & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ")) AND LockDate IS NOT NULL", conSchool, tranObj)
                If dt.Rows.Count > 0 Then
                    divstatus = 1
                End If
            Next
            If divstatus = 1 Then
                uMsgE("Datewise locking of subject or sub subject is already done")
                Exit Sub
            End If
            For k As Integer = 1 To cboDivision.Items.Count - 1
                Dim drv As DataRowView = CType(cboDivision.Items(k), DataRowView)
                htabField.Remove("DivisionId")
                htabField.Add("DivisionId", drv("Id"))
                ' Per division, either every listed subject or the one chosen subject is updated.
                If cboSubject.SelectedValue = -9999 Then

                    For i = 1 To cboSubject.Items.Count - 1
                        htabField.Remove("CourseSubjectId")
                        Dim drvs As DataRowView = CType(cboSubject.Items(i), DataRowView)
                        htabField.Add("CourseSubjectId", drvs("Id"))
                        htabField.Remove("FinalId")
                        Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                        "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & drvs("Id"), conSchool, tranObj)
                        htabField.Remove("CourseSubjectTrialId")
                        htabField.Add("CourseSubjectTrialId", CID)
                        If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & drvs("Id") & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & drv("Id"), tranObj) Then
                            isModify = True
                        Else
                            isModify = False
                        End If
                        dt = getDataTable("SELECT FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate FROM USAUserPowerFinal WHERE (CourseSubjectId = " & drvs("Id") & ") AND (CourseSubjectTrialId =" & CID & ") AND (DivisionId = " & drv("Id") & ")", conSchool, tranObj)
                        If dt.Rows.Count > 0 Then
                            If uNullStr(dt.Rows(0)("LockDate")) <> "" Then
                                uMsgE("Date wise locking is already done")
                                ' Leaves only the subject loop for this division; the next
                                ' division is still processed.
                                Exit For
                            End If
                            If isModify Then

                                saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                            End If
                        End If

                    Next
                Else
                    htabField.Remove("FinalId")
                    htabField.Remove("CourseSubjectId")
                    htabField.Add("CourseSubjectId", cboSubject.SelectedValue)
                    Dim CID As Object = getValue("USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId",
                    "USACourseSubjectTrial.CourseSubjectTrialId", "USATrialMaster.TrialId=" & cboTrial.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId=" & cboSubject.SelectedValue, conSchool, tranObj)
                    htabField.Remove("CourseSubjectTrialId")
                    htabField.Add("CourseSubjectTrialId", CID)
                    If isExistingRecord1("USAUserPowerFinal", "CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectTrialId=" & CID & " AND DivisionId=" & drv("Id"), tranObj) Then
                        isModify = True
                    Else
                        isModify = False
                    End If
                    dt = getDataTable("SELECT FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate FROM USAUserPowerFinal WHERE (CourseSubjectId = " & cboSubject.SelectedValue & ") AND (CourseSubjectTrialId =" & CID & ") AND (DivisionId = " & drv("Id") & ")", conSchool, tranObj)
                    If dt.Rows.Count > 0 Then
                        ' The message is shown but the loop carries on to the next division
                        ' without updating this row.
                        If uNullStr(dt.Rows(0)("LockDate")) <> "" Then
                            uMsgE("Date wise locking is already done")
                        ElseIf isModify Then
                            saveRecords("USAUserPowerFinal", htabField, "FinalId=" & FinalId, conSchool, tranObj)
                        End If
                    End If

                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Checks course, assessment, term and trial in that order, focusing the first missing one and
    ''' returning False. Division and subject are not required because the lock methods treat -9999
    ''' there as every listed entry.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgI("Select Course")
            cboCourse.Select()
            isValidSave = False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgI("Select Assessment Type")
            cboAssessment.Select()
            isValidSave = False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgI("Select Term")
            cboTerm.Select()
            isValidSave = False
        ElseIf cboTrial.SelectedValue = -99999 Then
            ' cboTrial is presented to the user as "Assessment", matching the grid header for the
            ' trial column.
            uMsgI("Select Assessment")
            cboTrial.Select()
            isValidSave = False


        Else
            isValidSave = True
        End If

    End Function
    Private Sub getFocusonCourse(courseId As Integer)
        dgvMarkEntryLocking.ClearSelection()
        Dim rowindex As Integer = -1

        For Each row As DataGridViewRow In dgvMarkEntryLocking.Rows

        Next

        If rowindex <> -1 Then
            dgvMarkEntryLocking.Select()


            dgvMarkEntryLocking.FirstDisplayedScrollingRowIndex = dgvMarkEntryLocking.SelectedRows(0).Index
        End If

    End Sub
    ''' <summary>
    ''' Configures the shared frmSelect dialog to list course parts with course, part, grading scale
    ''' and entry method, then shows it modally.
    ''' </summary>
    Private Sub SelectCoursePart()
        With frmSelect
            ' The fifth expression maps EntryMethod 'M' and 'G' to readable text with Switch; the
            ' remaining quoted-empty arguments fill unused column slots.
            .LoadSelectDet("CoursePartId", "Courses.Description", "USAPartMaster.PartName+'  '+USAPartMaster.Description", "GradeTypeName", "Switch(EntryMethod ='M','Mark Entry',EntryMethod ='G','Grade Entry' )", "''", "''", "''", "''", "''", "''")

            .currTable = "USAPartMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USAGradeTypeMaster ON USACoursePart.GradeTypeId = USAGradeTypeMaster.GradeTypeId) ON USAPartMaster.PartId = USACoursePart.PartId"
            .currOrderBy = "Courses.CourseOrder, USAPartMaster.PartOrder"
            .IsExtendedSearch = True
            ' The dialog opens 5 pixels right of and 190 pixels below this form's top-left corner.
            .currLeft = Me.Location.X + 5
            .currTop = Me.Location.Y + 190
            .currConn = conSchool
            .currWhere = "1=1"
            .currFormHW(360, 530)
            .currCapName1 = "Course"
            .currCapName2 = "Part"
            .currCapName3 = "Grading Scale"
            .currCapName4 = "Entry Method"
            ' Widths for ten possible columns; only the first four have non-zero widths, matching
            ' currCols = 4.
            .currColWidth(2, 4, 3, 3, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' Deletes the row whose id is currently in FinalId, outside any transaction.
    ''' </summary>
    Private Sub delete()
        deleteRecords("USAUserPowerFinal", "FinalId=" & FinalId, Nothing, Nothing)
    End Sub
    Private Function isValidDelete() As Boolean


    End Function
    ''' <summary>
    ''' Runs a SELECT * on the given table and where clause through conSchool, joined to the
    ''' transaction when one is passed. When at least one row exists it returns True and, as a side
    ''' effect, stores the first row's FinalId in the form field.
    ''' </summary>
    Public Function isExistingRecord1(strTableName As String,
                             Optional strWhereClause As String = "1=1",
                             Optional ByRef sqlTran As OleDb.OleDbTransaction = Nothing) _
                             As Boolean

        Dim strSQLCommand As String
        Dim sqlcmd As New OleDb.OleDbCommand
        Dim Dsin As New DataSet()

        ' An OleDb command run on a connection with an open transaction must have that transaction
        ' assigned, so it is set whenever one is passed.
        If Not IsNothing(sqlTran) Then
            sqlcmd.Transaction = sqlTran
        End If

        ' The where clause is inserted as given; the callers build it from combo values and ids.
        strSQLCommand = "SELECT * FROM " & strTableName & " Where " & strWhereClause
        sqlcmd.CommandText = strSQLCommand
        ' Uses the form's shared connection regardless of table, so the table must live in that
        ' database.
        sqlcmd.Connection = conSchool
        Dim mySQLAdapter As New OleDb.OleDbDataAdapter(sqlcmd)
        mySQLAdapter.Fill(Dsin)
        mySQLAdapter.Dispose()

        If Dsin.Tables(0).Rows.Count > 0 Then

            ' The id is read as text and converted back to Long on assignment; this is how lock,
            ' Unlock and Unlock_Temp learn which row to update or delete.
            FinalId = Dsin.Tables(0).Rows(0)("FinalId").ToString
            isExistingRecord1 = True
        Else
            isExistingRecord1 = False

        End If

    End Function
#End Region

#Region "ControlEvents"

    ''' <summary>
    ''' Any failure during initial loading is reported through errorTrap instead of closing the
    ''' form.
    ''' </summary>
    Private Sub frmMarkEntryLocking_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            init()
        Catch Ex As Exception
            errorTrap(Ex.Message.ToString, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Changing the course refills every dependent list in dependency order and clears the grid,
    ''' because previous selections no longer apply.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        ' The handler acts only when this combo has focus, so SelectedIndexChanged events raised
        ' while lists are refilled by code from another control are ignored.
        If Not IsNothing(Me.ActiveControl) Then
            If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                ctrl = cboCourse

                ' Division and assessment depend only on course; term, trial and subject need
                ' assessment, so right after a course change they are filled with only the
                ' course-level or empty query.
                fillDivision()
                fillSubject()
                fillAssessment()
                fillTerm()
                fillTrial()
                clrGrid()
                RefreshGrid()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Changing the division redraws the grid and, once course, assessment and trial are chosen,
    ''' loads the matching rows.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" And cboDivision.SelectedValue <> Nothing Then
                    clrGrid()
                    RefreshGrid()

                    ' Term is not required here; fillGrid simply omits the term filter while it is
                    ' still -99999.
                    If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 Then
                        fillGrid()
                        getFocusonCourse(cboTrial.SelectedValue)
                    End If
                End If
            End If
        Catch Ex As Exception
            errorTrap(Ex.Message.ToString, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' A new assessment invalidates terms, trials and subjects, so they are refilled in dependency
    ''' order: term, then trial, which needs term, then subject.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" And cboAssessment.SelectedValue <> Nothing Then
                    ctrl = cboAssessment
                    clrGrid()
                    RefreshGrid()
                    fillTerm()
                    fillTrial()
                    fillSubject()
                    getFocusonCourse(cboAssessment.SelectedValue)
                End If
            End If
        Catch Ex As Exception
            errorTrap(Ex.Message.ToString, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' The trial is the last selection needed for the narrow subject query, so subjects are
    ''' refilled first and the grid loads once all four selections are real.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" And cboTrial.SelectedValue <> Nothing Then
                    ctrl = cboTrial
                    clrGrid()
                    RefreshGrid()
                    fillSubject()
                    ' All four selections are needed here, unlike the division and subject
                    ' handlers, which do not check term.
                    If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 And cboTerm.SelectedValue <> -99999 Then
                        fillGrid()
                        getFocusonCourse(cboTrial.SelectedValue)
                    End If
                End If
            End If
        Catch Ex As Exception
            errorTrap(Ex.Message.ToString, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Runs lock inside one transaction on conSchool and reloads the grid after commit.
    ''' </summary>
    Private Sub btnLock_Click(sender As Object, e As EventArgs) Handles btnLock.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim trans As Boolean = False

        Try
            If isValidSave() Then
                Cursor = Cursors.WaitCursor

                ' trans is set right after the transaction begins and cleared after commit, so the
                ' catch block rolls back only an open transaction.
                tranObj = conSchool.BeginTransaction
                trans = True
                Call lock(tranObj)

                ' Also commits when lock stopped early on a dated lock, keeping whatever it had
                ' already saved.
                tranObj.Commit()
                trans = False

                clrGrid()
                fillGrid()

                Cursor = Cursors.Default


            End If
        Catch Ex As Exception
            ' On any exception inside lock, every write of this click is undone.
            If trans Then
                tranObj.Rollback()
            End If
            Cursor = Cursors.Default
            errorTrap(Ex.Message, "Item")

        End Try
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then runs Unlock inside one transaction and reloads the grid.
    ''' </summary>
    Private Sub btnUnlock_Click(sender As Object, e As EventArgs) Handles btnUnlock.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim trans As Boolean = False
        Try
            If isValidSave() Then
                ' Proceeds only when the last fillGrid returned rows; with an empty grid the click
                ' does nothing, without a message.
                If dt.Rows.Count > 0 Then
                    ' The text argument does not change the dialog, which always asks the same
                    ' question.
                    If uMsgBoxDelete("Mark Entry Locking ") Then
                        Cursor = Cursors.WaitCursor
                        tranObj = conSchool.BeginTransaction
                        trans = True

                        Call Unlock(tranObj)

                        tranObj.Commit()
                        trans = False
                        clrGrid()
                        fillGrid()
                        Cursor = Cursors.Default
                    End If
                End If
            End If

        Catch Ex As Exception
            If trans Then
                tranObj.Rollback()
            End If
            Cursor = Cursors.Default
            errorTrap(Ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the Lock button, but calls Unlock_Temp and asks for no confirmation.
    ''' </summary>
    Private Sub btnTemp_Click(sender As Object, e As EventArgs) Handles btnTemp.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim trans As Boolean = False
        Try
            If isValidSave() Then
                Cursor = Cursors.WaitCursor
                tranObj = conSchool.BeginTransaction
                trans = True

                Call Unlock_Temp(tranObj)

                tranObj.Commit()
                trans = False
                clrGrid()
                fillGrid()
                Cursor = Cursors.Default
            End If

        Catch Ex As Exception
            If trans Then
                tranObj.Rollback()
            End If
            Cursor = Cursors.Default
            errorTrap(Ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the grid for the new subject filter once course, assessment and trial are chosen;
    ''' the lists are not changed.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        If Not IsNothing(Me.ActiveControl) Then
            If Me.ActiveControl.Name = "cboSubject" And cboSubject.SelectedValue <> Nothing Then
                ctrl = cboSubject

                If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 Then
                    fillGrid()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gives alternating row shading to every column except division and trial, whose backgrounds
    ''' are painted by the CellPainting handler.
    ''' </summary>
    Private Sub dgvMarkEntryLocking_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvMarkEntryLocking.CellFormatting
        If e.ColumnIndex <> 1 And e.ColumnIndex <> 2 Then
            With dgvMarkEntryLocking
                ' Even row indexes are white and odd ones light grey; for example, row 3 gives 3
                ' Mod 2 = 1, so it is painted with 224,224,224.
                If e.RowIndex Mod 2 = 0 Then
                    e.CellStyle.BackColor = Color.White
                Else
                    e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Paints division and trial cells so that runs of equal values look like one merged cell: a
    ''' bottom border is drawn only where the value changes, and text only on the first row of a
    ''' run.
    ''' </summary>
    Private Sub dgvMarkEntryLocking_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvMarkEntryLocking.CellPainting

        ' Header cells (row -1) are left to the default painting.
        If (e.ColumnIndex = 1 Or e.ColumnIndex = 2) AndAlso e.RowIndex <> -1 Then

            Using gridBrush As System.Drawing.Brush = New SolidBrush(dgvMarkEntryLocking.GridColor), _
                    backColorBrush As System.Drawing.Brush = New SolidBrush(e.CellStyle.BackColor)
                Using gridLinePen As System.Drawing.Pen = New System.Drawing.Pen(gridBrush)

                    'clear cell
                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

                    ' Draw the grid lines (only the bottom and right edges; otherwise it looks weird)
                    If e.RowIndex <> dgvMarkEntryLocking.Rows.Count - 1 Then
                        ' A following row with a value suppresses the bottom line when both values
                        ' match; for example, divisions "A", "A", "B" give no line under row 0 and
                        ' a line under row 1.
                        If dgvMarkEntryLocking.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                            If e.RowIndex < dgvMarkEntryLocking.Rows.Count - 1 AndAlso dgvMarkEntryLocking.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString <> e.Value.ToString Then
                                'if next Row cell value same as existing value then not draw 
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)

                            End If
                        Else 'draw 
                            ' An empty next row always ends the run, so the line is drawn.
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If
                    Else  'draw last line every time 
                        ' The last grid row always gets its bottom border.
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                    End If
                    ' The right border is drawn for every cell, so column separation is kept
                    ' inside merged runs.
                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)

                    ' Text is skipped when it repeats the row above; in the "A", "A", "B" example,
                    ' rows 0 and 2 show text and row 1 is left blank.
                    If e.Value IsNot Nothing Then
                        ' Row 0 always prints its value because there is no previous row to
                        ' compare with.
                        If e.RowIndex <= 0 OrElse dgvMarkEntryLocking.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                            'if previous row and current row values same not print value 
                            e.Graphics.DrawString(e.Value, e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                        End If
                    End If

                End Using
            End Using
            ' Marks the cell as fully painted so the grid does not draw its own background,
            ' borders or text over this drawing.
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Enter moves focus along the selection order Course, Division, Assessment, Term, Trial,
    ''' Subject, then the Lock button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboDivision.Focus()
        End If

    End Sub
    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub
    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub
    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboAssessment.Focus()
        End If
    End Sub
    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnLock.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A new term invalidates trials and subjects, so both are refilled and the grid is cleared;
    ''' the grid is not reloaded until a trial is chosen again.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" And cboTerm.SelectedValue <> Nothing Then
                    ctrl = cboTerm
                    clrGrid()
                    RefreshGrid()
                    fillTrial()
                    fillSubject()

                End If
            End If
        Catch Ex As Exception
            errorTrap(Ex.Message.ToString, "Item")
        End Try

    End Sub
    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Closes the form; a failure during closing is reported through errorTrap and the cursor is
    ''' restored.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch Ex As Exception
            Cursor = Cursors.Default
            '###### This centralised error trapping is implemented on 27 Sep 2018 ######
            errorTrap(Ex.Message.ToString, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Closes any open instance of the multiple-course locking form, tells it which form called it,
    ''' and shows it modally so that this form waits until it closes.
    ''' </summary>
    Private Sub linklblLocking_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linklblLocking.LinkClicked
        Dim stForm As String = Me.Name.ToString
        frmMultipleCourseLocking.Close()
        frmMultipleCourseLocking.FrmName(stForm)
        frmMultipleCourseLocking.BringToFront()
        frmMultipleCourseLocking.ShowDialog()
    End Sub
    ''' <summary>
    ''' Resets all lists and the grid through refreshForm, showing the wait cursor while it runs.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            Cursor = Cursors.Default
        Catch Ex As Exception
            Cursor = Cursors.Default
            errorTrap(Ex.Message, "Item")
        End Try
    End Sub
#End Region
End Class
