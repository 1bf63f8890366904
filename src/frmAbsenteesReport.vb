' Builds an absentee report. Cascading combo boxes pick course, division, subject, assessment,
' term and trial, and each fill method queries with the values already chosen above it. viewReport
' turns mark-entry rows marked 'A' into one row per student listing the subjects missed, and
' passes them with header parameters to a ReportViewer. The subject combo's -9998 value opens a
' checkbox panel, and the checked ids are kept both in a dsCustom row and in customCourseId.
' getSubjectId copies the current subject choice into cboSubject.Tag as a comma list, which every
' multi-subject query splices into an IN clause, so it must run before those queries.
Imports Microsoft.Reporting.WinForms
Public Class frmAbsenteesReport
    ''' <summary>
    ''' Comma-joined ids of the last saved custom subject list, built by customAdd and copied into
    ''' cboSubject.Tag by getSubjectId when the subject value is -9998. It keeps its value until
    ''' customAdd runs again for the subject list.
    ''' </summary>
    Dim customCourseId As String
    Dim clscustomarray As New clsCustomArray
    Dim ctrl As ComboBox
    ''' <summary>
    ''' strarray receives the checked ids from customOKk, and index holds how many leading entries
    ''' are valid; customAdd reads both. chkLod is set to 1 while lstCustom_ItemCheck changes
    ''' chkCustomSelectAll, so the select-all handler leaves the list items alone.
    ''' </summary>
    Dim strarray(50) As Integer, txtVl, rowchecknum, index, contn1, index1, chkLod As Integer
    ''' <summary>
    ''' dsCustom gets one table from customok with Name, Condition and Id columns, holding at most
    ''' one row per list name. contentDelete runs before each customAdd to keep that rule. arrayId
    ''' holds the ids listCheck splits out of a saved row.
    ''' </summary>
    Dim dsCustom As New DataSet, arrayId As Array
    ''' <summary>
    ''' Records which list the custom panel was opened for. OK, Cancel and customAdd compare it with
    ''' clscustomarray.Subject before touching the saved subject list.
    ''' </summary>
    Dim cmbString As String
    ''' <summary>
    ''' Collects the hidden Id column (SubItems(1)) of every checked row into strarray from slot 0
    ''' and leaves the count in index. For example, rows with ids 4, 7 and 9 with the last two
    ''' checked give strarray(0)=7, strarray(1)=9 and index=2.
    ''' </summary>
    Private Sub customOKk()
        Array.Clear(strarray, 0, strarray.Length)
        ' strarray starts with 51 slots. A longer list gets a fresh array of exactly the item
        ' count, so writing one slot per checked item can never go past the end.
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked = True Then
                ' CInt throws on non-numeric Id text; the exception reaches btnCustomOK_Click's
                ' handler, which passes it to errorTrap.
                strarray(index) = CInt(lstCustom.Items(i).SubItems(1).Text)
                index += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates the table that contentDelete, customAdd, listCheck and the Cancel handler all read
    ''' as Tables(0). init calls this before refreshForm because refreshForm's contentDelete already
    ''' reads that table.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    ''' <summary>
    ''' Removes every saved row whose Name matches, so a list can be replaced or dropped. The
    ''' AcceptChanges at the end makes the removals final, so the Rows.Count checks in listCheck and
    ''' btnCustomCancel_Click stop seeing them.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If (dsCustom.Tables(0).Rows.Count > 0) Then        'If selected Item is previously avialable on datatable
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                    dsCustom.Tables(0).Rows(i).Delete()
                End If
            Next
            dsCustom.AcceptChanges()           'change in datatble
        End If
    End Sub
    ''' <summary>
    ''' Joins the first index entries of value, not value.Length of them, because only those slots
    ''' were filled by customOKk. For example, value {7, 9} with index 2 gives customCourseId "7,9"
    ''' and Condition "Name IN(7,9) ", and the new row records both. Callers run contentDelete first
    ''' so the table keeps one row per name.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        dsCustom.AcceptChanges()
        Dim strCondition As String, IntstIndex As Integer
        If cmbString = clscustomarray.Subject Then
            For i = 0 To index - 1
                If (i = 0) Then
                    ' The Integer id is converted to text here, and later ids are appended with
                    ' commas and no spaces.
                    customCourseId = value(i)       'for creating condition
                Else
                    customCourseId = customCourseId & "," & value(i)     'for creating condition
                End If
            Next
            strCondition = Name & " IN(" & customCourseId & ") "
        End If
        ' Rows.Count read before Rows.Add equals the position the new row takes, so the lines
        ' below fill that row.
        IntstIndex = dsCustom.Tables(0).Rows.Count           'add the filterstring and condition on datatable
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(IntstIndex)("Name") = Name
        dsCustom.Tables(0).Rows(IntstIndex)("Condition") = strCondition
        ' Only a subject list stores its ids. Rows for any other name keep an empty Id and a
        ' Condition of Nothing.
        If cmbString = clscustomarray.Subject Then
            dsCustom.Tables(0).Rows(IntstIndex)("Id") = customCourseId
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the checkbox list from cbo's items starting at index 2. Each item's column 0 goes
    ''' to the hidden Id column and column 1 to the Name column set up by listLoad. It then
    ''' re-checks the ids saved under Name: a saved Id of "7,9" becomes arrayId {"7","9"}, and the
    ''' rows whose Id text is 7 or 9 are checked.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        ' updating listview
        If Not IsNothing(arrayId) Then
            ' Clearing keeps the array's length but blanks its entries, so ids left from an
            ' earlier list no longer match any row when no saved row is found.
            Array.Clear(arrayId, 0, arrayId.Length)   'array is claered if it contains any value
        End If
        lstCustom.Items.Clear()                  ' initial the value
        For i = 2 To cbo.Items.Count - 1
            Dim lv As New ListViewItem()
            ' The first cell of the ListViewItem stays empty; it is the narrow checkbox column, so
            ' the id and name shift to SubItems(1) and SubItems(2).
            lv.SubItems.Add(cbo.Items(i)(0))
            lv.SubItems.Add(cbo.Items(i)(1))
            lstCustom.Items.Add(lv)            ' add data to lstcustom
        Next
        ' for checking the list
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1        'checking that id is avalbl in datatble
            ' If several rows carried the same Name, the last one would win. contentDelete before
            ' each customAdd keeps it to one.
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then 'here name filels are Course,Subject,etc
                arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")        'If aval put value selected item(i.e ID)into the arrayid
            End If
        Next
        ' if id not nothing(if arrayid contans value,then arrayid value compare with ID of lstcustom,if same make checked to true
        If Not IsNothing(arrayId) Then
            For i = 0 To arrayId.Length - 1
                For j = 0 To lstCustom.Items.Count - 1
                    If arrayId(i) = lstCustom.Items(j).SubItems(1).Text Then
                        ' Setting Checked raises lstCustom_ItemCheck, which keeps
                        ' chkCustomSelectAll in step with the restored ticks.
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' ctrl must already point at the combo the panel belongs to, because its Name is read here.
    ''' Every branch disables the same set of controls, so only the panel stays usable until OK or
    ''' Cancel re-enables them.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        If ctrl.Name = "cboAssessment" Then
            Call uEnableControls(False, cboCourse, cboDivision, cboSubject, cboTerm, cboTrial, cboAssessment, btnView, btnRefresh, btnClose)
        ElseIf ctrl.Name = "cboTrial" Then
            Call uEnableControls(False, cboCourse, cboDivision, cboSubject, cboTerm, cboTrial, cboAssessment, btnView, btnRefresh, btnClose)
        Else
            Call uEnableControls(False, cboCourse, cboDivision, cboSubject, cboTerm, cboTrial, cboAssessment, btnView, btnRefresh, btnClose)
        End If
        pnlCustom.Focus()
        ' Adds grpbxAssessment's offset to the combo's Left and to its Top plus Height, so the
        ' panel opens just under the combo when the panel and the group box share a parent.
        pnlCustom.Location = New Point(cbo.Left + grpbxAssessment.Left, cbo.Top + cbo.Height + grpbxAssessment.Top)
        pnlCustom.BringToFront()
    End Sub
    ''' <summary>
    ''' Three columns: an 18-pixel checkbox column, an Id column of width 0 that stays readable
    ''' through SubItems(1), and a 180-pixel Name column. Clearing the columns first keeps repeated
    ''' calls from stacking extra columns.
    ''' </summary>
    Private Sub listLoad()
        ' initial listvalue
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
    ''' The order matters: the dsCustom table and the list columns must exist before refreshForm
    ''' fills combos and deletes the saved subject list.
    ''' </summary>
    Private Sub init()
        initForm()
        customok()
        listLoad()
        refreshForm()
    End Sub
    Private Sub initForm()
        Call showTitleIcon(Me)
    End Sub
    ''' <summary>
    ''' Returns the form to its starting state: fresh combos, hidden panel and report, controls
    ''' enabled and no saved subject list. Unchecking chkCustomSelectAll raises its handler with
    ''' chkLod at 0, which also unchecks any list rows.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        pnlCustom.Visible = False
        uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTerm, cboTrial, cboAssessment, btnView, btnRefresh, btnClose)
        chkCustomSelectAll.Checked = False
        contentDelete(clscustomarray.Subject)
        rvAbsenteesReport.Visible = False
    End Sub
    ''' <summary>
    ''' Fill order follows the dependencies. Division and subject read the course, assessment reads
    ''' course and subject, term adds assessment, and trial reads all of them.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillSubject()
        fillAssessment()
        fillTerm()
        fillTrial()
    End Sub
    Private Sub fillCourse()
        ' A combo with a DataSource set rejects changes to Items, so the binding is dropped before
        ' each refill; the other fill methods do the same before Items.Clear.
        cboCourse.DataSource = Nothing
        Call ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ' Without a chosen course the query ends in WHERE 1=2, which returns no division rows
        ' while going through the same fill routine.
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            Call ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            Call ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        ' Lists each course subject of the selected course once for part 1, ordered by the course
        ' subject's SlOrder; with no course the 1=2 query returns no subject rows.
        If cboCourse.SelectedValue <> -99999 Then
            Call ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId= 1", cboSubject, conSchool, True, True, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        Else
            Call ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        ' getSubjectId refreshes cboSubject.Tag, which the IN branch below reads.
        getSubjectId()
        'Fill Assessment to Combobox
        If cboCourse.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            Call ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=1 And USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "AssessmentOrder", Nothing)
        ElseIf cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
            Call ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=1 And USACourseSubject.CourseSubjectId In (" & cboSubject.Tag & ") ", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            Call ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' Tag must be current before the multi-subject branch puts it inside IN (...).
        getSubjectId()
        'fill term  combobox
        If cboCourse.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 And cboAssessment.SelectedValue <> -99999 Then
            ' Terms are found through USACourseSubjectTrial, so only terms that have a trial for
            ' this assessment, course and subject(s) appear, ordered by TermOrder.
            Call ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
            'if all not showed in subjectid in subject combo,then subject id come in between ( ).
        ElseIf (cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998) And cboAssessment.SelectedValue <> -99999 Then
            Call ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId In ( " & cboAssessment.SelectedValue & ") And USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId in (" & cboSubject.Tag & ")", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        ElseIf (cboSubject.SelectedValue <> -9999 Or cboSubject.SelectedValue = -9998) And cboAssessment.SelectedValue <> -99999 Then
            Call ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId In ( " & cboAssessment.SelectedValue & ") And USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ' Reached when no assessment is chosen, for example; the 1=2 query leaves no term
            ' rows.
            Call ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub
    Private Sub fillTrial()
        ' Tag is rebuilt first because the multi-subject branch below splices it into the IN
        ' clause.
        getSubjectId()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        'fill trial  combobox
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            ' Trials are filtered by course, assessment, term and subject together. The next
            ' branch swaps the single CourseSubjectId for the Tag list when the subject value is
            ' -9999 or -9998.
            Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf (cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998) And cboTerm.SelectedValue <> -99999 Then
            Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId In (" & cboSubject.Tag & ") And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 And cboTerm.SelectedValue <> -99999 Then
            Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubject.CourseSubjectId = " & cboSubject.SelectedValue & ") And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Turns the subject choice into the text that queries place inside IN (...). The value -9999
    ''' joins the "Id" column of every item from index 1 on, so ids 7, 9 and 12 give "7, 9, 12". The
    ''' value -9998 uses customCourseId from the last saved custom list. Any other value is used
    ''' alone.
    ''' </summary>
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then
            For i = 1 To cboSubject.Items.Count - 1
                If i = 1 Then
                    Dim r As DataRowView
                    ' Items are read as DataRowView, so the combo must be data-bound to rows that
                    ' carry an "Id" column.
                    r = cboSubject.Items(i)
                    cboSubject.Tag = r.Item("Id").ToString
                Else
                    Dim r As DataRowView
                    r = cboSubject.Items(i)
                    cboSubject.Tag += ", " & r.Item("Id").ToString
                End If
            Next
        ElseIf cboSubject.SelectedValue = -9998 Then
            cboSubject.Tag = customCourseId
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Checks each required combo in screen order. The first still at -99999 gets focus and a
    ''' message, and False stops btnView_Click from building the report. Subject is not checked
    ''' here; viewReport uses whatever getSubjectId puts in Tag.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgE("Select Course")
            Return False
        ElseIf cboDivision.SelectedValue = -99999 Then
            cboDivision.Select()
            uMsgE("Select Divison")
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            cboAssessment.Select()
            uMsgE("Select Assessment Type")
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgE("Select Term")
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            cboTrial.Select()
            uMsgE("Select Assessment")
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Queries every mark-entry detail marked 'A' for the chosen course, division, term, part,
    ''' assessment, trial and subject list. It then groups the rows by admission number, looks up
    ''' each student in the chosen course and division, and writes one row per student: admission
    ''' number, class number, name and a comma list of missed subjects.
    ''' </summary>
    Private Sub viewReport()
        Dim dtAbsAdm, dtAbsStd, dtAbsCrsSub, dtAbsAdmCrsSub, dtFnl, dtCseDtls As New DataTable 'Datatables
        Dim strCrsSub As String
        Dim dc As String
        ' This local index shadows the form field of the same name, so building the report does
        ' not disturb the count left by customOKk.
        Dim index As Integer = 0
        ' The subject filter below is the comma list in Tag, so it is rebuilt from the current
        ' subject choice first.
        getSubjectId()

        dtAbsAdm = getDataTable(" SELECT DISTINCT USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, USATrialMarkEntry.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.SubjectId, USASubjectMaster.SubjectStatus, USASubjectMaster.ShortName
                    FROM USASubjectMaster INNER JOIN ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) INNER JOIN (USATrialEntryBy INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                    WHERE (((USATrialMarkEntryDet.Attendance)='A') AND ((USATrialMarkEntry.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & "))", conSchool, Nothing)
        If dtAbsAdm.Rows.Count > 0 Then 'If datatable has rows then it is executed
            dtFnl.Columns.Add("AdmissionNo")
            ' ClassNo is typed Int32 so the final sort is numeric: class 2 comes before class 10,
            ' which text sorting would reverse.
            dtFnl.Columns.Add("ClassNo", System.Type.GetType("System.Int32"))
            dtFnl.Columns.Add("Name")
            dtFnl.Columns.Add("Subject")
            ' The distinct admission numbers drive the loop, so a student absent in three subjects
            ' still yields one report row.
            dtAbsAdmCrsSub = dtAbsAdm.DefaultView.ToTable(True, "AdmissionNo")
            For j = 0 To dtAbsAdmCrsSub.Rows.Count - 1
                ' The filter is built from a value taken from dtAbsAdm itself, so at least one row
                ' matches and CopyToDataTable has rows to copy.
                dtAbsCrsSub = dtAbsAdm.Select("AdmissionNo=" & dtAbsAdmCrsSub.Rows(j)("AdmissionNo")).CopyToDataTable
                dtAbsStd = getDataTable("SELECT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.AdmissionNoActual
                                    FROM Students
                                    WHERE (((Students.AdmissionNo)=" & dtAbsAdmCrsSub.Rows(j)("AdmissionNo") & ") AND ((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((Students.DivisionID)=" & cboDivision.SelectedValue & "))", conSchool, Nothing)
                ' Absentees with no student record in the selected course and division are
                ' skipped. index only advances when a row is added, so Rows(index) is always the
                ' row just added.
                If dtAbsStd.Rows.Count > 0 Then
                    For i = 0 To dtAbsCrsSub.Rows.Count - 1
                        ' For a subject whose SubjectStatus is "O", the short name comes from this
                        ' student's USAStudentOptions row for that course subject when one exists;
                        ' otherwise the mark-entry subject's ShortName is used.
                        If dtAbsCrsSub.Rows(i)("SubjectStatus").ToString = "O" Then
                            dtCseDtls = getDataTable("SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId, USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectStatus
                                    FROM USASubjectMaster INNER JOIN  USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                    WHERE (USAStudentOptions.CourseSubjectId = " & dtAbsCrsSub.Rows(i)("CourseSubjectId") & ") AND (USAStudentOptions.AdmissionNo = " & dtAbsAdmCrsSub.Rows(j)("AdmissionNo") & ")", conSchool, Nothing)
                            If dtCseDtls.Rows.Count > 0 Then
                                strCrsSub = dtCseDtls.Rows(0)("ShortName")
                            Else
                                strCrsSub = dtAbsCrsSub.Rows(i)("ShortName")
                            End If
                        Else
                            strCrsSub = dtAbsCrsSub.Rows(i)("ShortName")
                        End If
                        ' The first subject starts the list and later ones are appended, so ENG
                        ' then MAT gives "ENG, MAT".
                        If i = 0 Then
                            dc = strCrsSub
                        Else
                            dc = dc & ", " & strCrsSub
                        End If
                    Next
                    dtFnl.Rows.Add()
                    ' The lookup key is AdmissionNo, but the report shows AdmissionNoActual in
                    ' that column.
                    dtFnl.Rows(index)("AdmissionNo") = dtAbsStd.Rows(0)("AdmissionNoActual")
                    dtFnl.Rows(index)("ClassNo") = dtAbsStd.Rows(0)("ClassNo")
                    dtFnl.Rows(index)("Name") = dtAbsStd.Rows(0)("Name")
                    dtFnl.Rows(index)("Subject") = dc
                    index += 1
                End If
            Next
            dtFnl.DefaultView.Sort = "ClassNo ASC,Name ASC"
            ' ToTable copies the rows in the view's sorted order, ClassNo first and then Name for
            ' ties, so the report receives them already ordered.
            dtFnl = dtFnl.DefaultView.ToTable
            ' Zero rows is still possible here when every absentee was skipped for not being in
            ' the selected division.
            If dtFnl.Rows.Count > 0 Then
                Dim htParms As New Hashtable
                htParms.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
                htParms.Add("StrPlace", gSchoolPlace)
                htParms.Add("StrCourse", cboCourse.Text)
                htParms.Add("StrDivision", cboDivision.Text)
                htParms.Add("StrTerm", cboTerm.Text)
                htParms.Add("StrAssessment", cboAssessment.Text)
                htParms.Add("StrTrial", cboTrial.Text)
                ' The subject header shows the combo text only for a single subject; for the -9999
                ' and -9998 lists it is left blank.
                If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
                    htParms.Add("StrSubject", cboSubject.Text)
                Else
                    htParms.Add("StrSubject", "")
                End If
                ' The table is passed under the data set name "dsAbsenteesReport" together with
                ' the rdlc file name and the header values gathered above.
                Call ViewRpt(rvAbsenteesReport, dtFnl, "dsAbsenteesReport", "rdlcAbsenteesReport.rdlc", htParms)
                rvAbsenteesReport.Visible = True
            Else
                rvAbsenteesReport.Visible = False
                uMsgE("No Data For Specified Condition")
            End If
        Else
            rvAbsenteesReport.Visible = False
            uMsgE("No Data For Specified Condition")
        End If
    End Sub
    ''' <summary>
    ''' Runs init once when the form opens; any exception goes to errorTrap instead of escaping the
    ''' Load event.
    ''' </summary>
    Private Sub frmAbsenteesReport_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Call init()
            cboCourse.Focus()
            rvAbsenteesReport.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Refilling combos in code also raises SelectedIndexChanged. The ActiveControl test lets only
    ''' a user change on cboCourse refill the dependent combos. The saved custom subject list is
    ''' dropped because the subject combo has just been refilled for the new course.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged

        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                    Call fillDivision()
                    Call fillSubject()
                    Call fillAssessment()
                    Call fillTerm()
                    Call fillTrial()
                    cboCourse.Focus()
                    rvAbsenteesReport.Visible = False
                    contentDelete(clscustomarray.Subject)
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' No other combo is filled from the division, so a division change only hides the report built
    ''' for the old one.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    If cboDivision.SelectedValue <> Nothing Then
                        rvAbsenteesReport.Visible = False
                        cboDivision.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The value -9998 opens the checkbox panel with the previously saved ids re-ticked. ctrl and
    ''' cmbString are recorded here because the panel's OK and Cancel handlers act on them. Any
    ''' other real subject closes the panel, drops the saved list and refills assessment, term and
    ''' trial.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> Nothing Then
                        ctrl = Me.cboSubject
                        If cboSubject.SelectedValue = -9998 Then
                            ' The box starts unchecked, and its handler clears the old ticks.
                            ' listCheck's re-ticking then raises ItemCheck, which sets the box
                            ' again only when every row ends up checked.
                            chkCustomSelectAll.Checked = False
                            Call listCheck(clscustomarray.Subject, Me.cboSubject)
                            Call showSelectCustom(Me.cboSubject)
                            cmbString = clscustomarray.Subject
                            cboSubject.Focus()
                        Else
                            ' Blanking the old ids keeps a later reopening of the panel from
                            ' ticking rows of a list that is being dropped.
                            If Not IsNothing(arrayId) Then
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If
                            pnlCustom.Visible = False
                            Call uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTerm, cboTrial, cboAssessment, btnView, btnRefresh, btnClose)
                            Call contentDelete(clscustomarray.Subject)
                            Call fillTerm()
                            Call fillTrial()
                            Call fillAssessment()
                        End If
                        cboSubject.Focus()
                        rvAbsenteesReport.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' A new assessment changes which terms and trials exist, so both are refilled.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> -99999 And cboAssessment.SelectedValue <> Nothing Then
                        Call fillTerm()
                        Call fillTrial()
                        cboAssessment.Focus()
                        rvAbsenteesReport.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Only trials depend on the term, so only cboTrial is refilled.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue <> Nothing Then
                        Call fillTrial()
                        cboTerm.Focus()
                        rvAbsenteesReport.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Nothing is filled from the trial, so a trial change only hides the stale report.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    If cboTrial.SelectedValue <> -99999 And cboTrial.SelectedValue <> Nothing Then
                        cboTrial.Focus()
                        rvAbsenteesReport.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The report is built only when isValidView passes. The cursor is reset on both the normal and
    ''' the error path.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            Cursor = Cursors.WaitCursor
            If isValidView() Then
                Call viewReport()
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every combo and the saved-list state through refreshForm, then returns focus to the
    ''' first combo.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            cboCourse.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus down the form in the same order the combos depend on each other: course,
    ''' division, subject, assessment, term, trial, then the View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboDivision.Focus()
        End If
    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboAssessment.Focus()
        End If
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The last combo in the Enter chain moves focus to btnView, so the report can be requested
    ''' from the keyboard.
    ''' </summary>
    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A user click on select-all ticks or unticks every row. When chkLod is 1, the change came
    ''' from lstCustom_ItemCheck syncing the box, and the rows are left alone. The flag is reset
    ''' afterwards either way.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i = 0 To lstCustom.Items.Count - 1  'select all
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
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    'check whether all the items are checked or not.If all items are checked, then the select all option is checked, else not
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            ' During ItemCheck the changing row's Checked still holds the old state, so its
            ' pending state is read from e.NewValue while every other row is read through Checked.
            For i = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    ' A NewValue of 0 is CheckState.Unchecked. Any unticked row means select-all
                    ' must be off, and chkLod is raised around the change so the select-all
                    ' handler does not untick every row.
                    If e.NewValue = 0 Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    If lstCustom.Items(i).Checked = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next
            ' Reached only when the changing row becomes checked and every other row already is.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    '   .........when ok on custom panel............
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            ' customOKk fills strarray and index. With at least one tick, the saved subject list
            ' is replaced by the new one and Tag plus the dependent combos are rebuilt from it.
            ' With no ticks, the combo returns to -9999 and the saved list is dropped.
            Call customOKk()
            If index > 0 Then
                If cmbString = clscustomarray.Subject Then
                    ' Deleting before adding keeps one saved row per list name, which listCheck
                    ' and the Cancel handler rely on.
                    Call contentDelete(clscustomarray.Subject)
                    Call customAdd(clscustomarray.Subject, strarray)
                    getSubjectId()
                    fillTerm()
                    fillTrial()
                    fillAssessment()
                End If
            Else
                ' Setting the value in code raises SelectedIndexChanged, but the subject handler
                ' acts only when cboSubject is the active control.
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Subject Then
                    Call contentDelete(clscustomarray.Subject)
                    getSubjectId()
                    fillTerm()
                    fillTrial()
                    fillAssessment()
                End If
            End If
            If chkCustomSelectAll.Checked = True Then
                ' With select-all ticked, the combo is set to -9998, and getSubjectId then takes
                ' the ids from customCourseId.
                ctrl.SelectedValue = -9998
                ' related combo box corresponding to subject table
                If cmbString = clscustomarray.Subject Then
                    getSubjectId()
                    fillTerm()
                    fillTrial()
                    fillAssessment()
                End If
            End If
            ' Focus returns to the combo that opened the panel. Each branch re-enables the same
            ' set of controls that showSelectCustom disabled.
            ctrl.Focus()
            pnlCustom.Visible = False
            If ctrl.Name = "cboAssessment" Then
                Call uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTerm, cboTrial, cboAssessment, btnView, btnRefresh, btnClose)
            ElseIf ctrl.Name = "cboTrial" Then
                Call uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTerm, cboTrial, cboAssessment, btnView, btnRefresh, btnClose)
            ElseIf ctrl.Name = "cboSubject" Then
                Call uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTerm, cboTrial, cboAssessment, btnView, btnRefresh, btnClose)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Cancel keeps an earlier saved list: customEntryFound becomes 1 when dsCustom still holds a
    ''' row for cmbString, and the selection is left as it is. With no saved list the subject goes
    ''' back to -9999.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        ' The panel closes and the controls that showSelectCustom disabled are enabled again
        ' before any saved-list check.
        pnlCustom.Visible = False
        Call uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTerm, cboTrial, cboAssessment, btnView, btnRefresh, btnClose)
        Dim customEntryFound As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                ' Column 0 is Name, as created by customok, so this looks for a saved row for the
                ' list the panel was opened for.
                If dsCustom.Tables(0).Rows(i)(0) = cmbString Then
                    customEntryFound = 1
                End If
            Next
        Else
            cboSubject.SelectedValue = -9999
        End If
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i)(0) = cmbString Then
                    customEntryFound = 1
                End If
            Next
        Else
            cboSubject.SelectedValue = -9999
        End If
        ' With no saved list for cmbString, the combo goes back to -9999. Any leftover subject row
        ' is dropped first when the combo has no selection at all.
        If customEntryFound = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Subject Then
                If ctrl.SelectedIndex = -1 Then
                    Call contentDelete(clscustomarray.Subject)
                End If
            End If
            ctrl.SelectedValue = -9999
        End If
        ' Unticking select-all runs its handler with chkLod at 0, which unticks the list rows. Tag
        ' and the dependent combos are then rebuilt from whatever subject value remains.
        chkCustomSelectAll.Checked = False
        getSubjectId()
        fillTerm()
        fillTrial()
        fillAssessment()
    End Sub
End Class
