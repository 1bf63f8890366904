''' <summary>
''' Builds a per-student mark report for the sub-subjects of one course subject. Cascading combo
''' boxes narrow course, division, subject, sub-subject, assessment, term and trial, and viewReport
''' turns the chosen Ids into queries, adds per-trial totals, percentages and grades, and hands the
''' table to a report viewer. Each fill method reads the selections made by the fills before it, so
''' initCombo and the SelectedIndexChanged handlers call them in a fixed order. The get...Id methods
''' store the chosen Id, or a comma list of Ids, in each combo's Tag, and later queries splice those
''' Tags into IN clauses. A selected value of -99999 marks an empty choice, -9999 takes every listed
''' entry, and -9998 on the sub-subject combo opens a checked-list panel whose picks are kept in
''' dsCustom and customSubSubjectId. The handlers refill only when their own combo is the active
''' control, which keeps programmatic selection changes from cascading.
''' </summary>
Public Class frmSubSubjectMarkEntryReport
    ''' <summary>
    ''' Filled by getCoursePartId from the chosen course and read by fillSubject; it is 0 when the
    ''' course has no matching part.
    ''' </summary>
    Private CoursePartID As Integer
    Dim clscustomarray As New clsCustomArray
    ''' <summary>
    ''' The combo the custom panel was opened for. cboSubSubject_SelectedIndexChanged sets it before
    ''' showSelectCustom reads its Name, and the panel's OK and Cancel buttons write its
    ''' SelectedValue back.
    ''' </summary>
    Dim ctrl As ComboBox
    ''' <summary>
    ''' Holds the Ids of the checked panel items, filled by customOKk and passed to customAdd; only
    ''' the first index entries are meaningful.
    ''' </summary>
    Dim strarray(50) As Integer
    Dim txtVl As Integer
    Dim rowchecknum As Integer
    ''' <summary>
    ''' Count of checked items found by the last customOKk run; btnCustomOK_Click treats 0 as an
    ''' empty pick, and customAdd joins that many strarray entries.
    ''' </summary>
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
    ''' <summary>
    ''' Comma list of the custom-picked sub-subject Ids, e.g. "4,7,9"; geSubSubjectId copies it into
    ''' cboSubSubject.Tag when -9998 is selected.
    ''' </summary>
    Dim customSubSubjectId As String
    Dim customDivisionId As String
    Dim customCourseId As String
    Dim customAssessId As String
    Dim customTrialId As String
    ''' <summary>
    ''' Set to 1 by lstCustom_ItemCheck around its own change of chkCustomSelectAll, so the
    ''' select-all handler leaves the list items alone; that handler resets it to 0.
    ''' </summary>
    Dim chkLod As Integer
    ''' <summary>
    ''' One table, built by customok, with a Name/Condition/Id row per stored custom selection;
    ''' refreshForm and the panel code read Tables(0), so customok must run first.
    ''' </summary>
    Dim dsCustom As New DataSet
    ''' <summary>
    ''' Ids split from the stored row's Id column, used by listCheck to re-check the items picked
    ''' last time.
    ''' </summary>
    Dim arrayId As System.Array
    ''' <summary>
    ''' Names the custom selection the open panel edits; it is set to clscustomarray.SubSubject when
    ''' the panel opens for cboSubSubject and compared against that value by OK, Cancel and
    ''' customAdd.
    ''' </summary>
    Dim cmbString As String
    Public StrPromotion As String = "NO"
    Private Sub initForm()
        Call mdlForm.showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Order matters: customok creates the dsCustom table that contentDelete in refreshForm reads,
    ''' and listLoad sets up the lstCustom columns before any list is filled.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call customok()
        Call listLoad()
        Call refreshForm()
    End Sub
    ''' <summary>
    ''' Returns the form to its starting state: refills every combo, hides the report, restores the
    ''' admission-number checkbox from the setting saveAdmissNoSettings writes, clears the other
    ''' options, closes the custom panel and drops any stored sub-subject pick.
    ''' </summary>
    Private Sub refreshForm()
        Call initCombo()
        rvSubSubjectMarkEntryReport.Visible = False
        ' A stored 1 checks the box; any other value leaves it unchecked.
        If getFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT-SUBSUBJECT", conReg, Nothing) = 1 Then
            chkAdmission.Checked = True
        Else
            chkAdmission.Checked = False
        End If
        Call getFormOptions("Avoid_Non-Promotion_Subject", "frmTrialMarkEntryRpt", "UnCheck")
        chkGrade.Checked = False
        chkMarkOnly.Checked = False
        pnlCustom.Visible = False
        Call UEnableControls(True, cboAssessment, cboSubSubject, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject, chkAdmission, chkGrade, btnRefresh, btnView, chkMarkOnly, chkGrade)
        chkCustomSelectAll.Checked = False
        Call contentDelete(clscustomarray.SubSubject)
    End Sub
    Private Sub customOKk()
        ' Collects the Ids of checked items into strarray and leaves their count in index, which
        ' customAdd reads. strarray is grown to a slot for every list item. SubItems(1) is the hidden Id column.
        Array.Clear(strarray, 0, strarray.Length)
        ' Growing the array keeps a list longer than 51 items from overrunning strarray; ReDim
        ' drops the old contents, which the Clear above has already discarded.
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i = 0 To lstCustom.Items.Count - 1
            If (lstCustom.Items(i).Checked = True) Then
                strarray(index) = lstCustom.Items(i).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates the single dsCustom table with the text columns Name, Condition and Id. It is called
    ''' once from init, and the rest of the form reads Tables(0).
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    ''' <summary>
    ''' Removes every stored row whose Name matches. Delete only marks each row, so the loop indexes
    ''' stay valid, and AcceptChanges afterwards takes the marked rows out of the table.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                    dsCustom.Tables(0).Rows(i).Delete()
                End If
            Next
            dsCustom.AcceptChanges()
        End If
    End Sub
    ''' <summary>
    ''' Appends a row for Name holding a SQL condition and the raw Id list. For the sub-subject pick
    ''' with index 3 and value {4,7,9}, customSubSubjectId becomes "4,7,9", Condition becomes Name
    ''' &amp; " IN(4,7,9) " and Id becomes "4,7,9". Callers run contentDelete first, so each name
    ''' keeps at most one row. For any other cmbString, Condition stays Nothing and Id is not set.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        Dim strvalue As String
        ' Committing pending deletions first makes Rows.Count below exclude rows that are only
        ' marked deleted, so it equals the new row's position.
        dsCustom.AcceptChanges()
        If cmbString = clscustomarray.SubSubject Then
            For i1 As Integer = 0 To index - 1
                If i1 = 0 Then
                    customSubSubjectId = value(i1)
                Else
                    customSubSubjectId = customSubSubjectId & "," & value(i1)
                End If
            Next
            strvalue = Name & " IN(" & customSubSubjectId & ") "
        End If
        Dim i As Integer = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(i).Item("Name") = Name
        dsCustom.Tables(0).Rows(i).Item("Condition") = strvalue
        If cmbString = clscustomarray.SubSubject Then
            dsCustom.Tables(0).Rows(i).Item("Id") = customSubSubjectId
        End If
    End Sub
    ''' <summary>
    ''' Fills lstCustom from the combo's entries and re-checks those whose Id appears in the stored
    ''' row for Name, so reopening the panel shows the last pick. Each item gets the entry's first
    ''' column as its hidden Id subitem and its second column as the visible name. Entries at
    ''' positions 0 and 1 of the combo are not offered.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        ' Blanks Ids left over from an earlier panel, so they do not re-check items when no stored
        ' row exists for Name.
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        If cbo.Name = cboSubSubject.Name Then
            For i = 2 To cbo.Items.Count - 1
                Dim lvi As New ListViewItem
                lvi.SubItems.Add(cbo.Items(i).Item(0))
                lvi.SubItems.Add(cbo.Items(i).Item(1))
                lstCustom.Items.Add(lvi)
            Next
        Else
            For i = 2 To cbo.Items.Count - 1
                Dim lvi As New ListViewItem
                lvi.SubItems.Add(cbo.Items(i).Item(0))
                lvi.SubItems.Add(cbo.Items(i).Item(1))
                lstCustom.Items.Add(lvi)
            Next
        End If
        ' When several rows share Name, the Id list of the last one wins; calling contentDelete
        ' before customAdd keeps it to one row.
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(i).Item("Id"), ",")
            End If
        Next
        If Not IsNothing(arrayId) Then
            For k = 0 To arrayId.Length - 1
                For X = 0 To lstCustom.Items.Count - 1
                    ' The comparison is by text, so "4" from the split matches an item whose Id
                    ' subitem reads "4".
                    If arrayId(k) = lstCustom.Items(X).SubItems(1).Text Then
                        lstCustom.Items(X).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shows the checked-list panel just below the combo. The combo's coordinates are treated as
    ''' relative to grpbxAssessment, so the box origin is added to reach form coordinates; e.g. a
    ''' combo at (10, 40) with height 21 inside a box at (5, 60) puts the panel at (15, 121). While
    ''' sub-subjects are being picked the other inputs are disabled, and OK or Cancel enables them
    ''' again.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        ' ctrl must already point at the combo; the sub-subject handler sets it before this call.
        If ctrl.Name = "cboSubSubject" Then
            Call UEnableControls(False, cboCourse, cboAssessment, cboSubject, cboSubSubject, cboTerm, cboTrial, chkAdmission, chkGrade, btnView, chkMarkOnly, btnRefresh, btnClose)
        End If
        pnlCustom.Focus()
        pnlCustom.Location = New Point(cbo.Left + grpbxAssessment.Left, cbo.Top + cbo.Height + grpbxAssessment.Top)
        pnlCustom.BringToFront()
    End Sub
    ''' <summary>
    ''' Three columns: subitem 0 carries the checkbox, the zero-width Id column hides each item's
    ''' Id, and Name shows the text. The header is hidden and only one row can be selected.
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
    ''' The order is required: each fill reads the selection left by the earlier ones, e.g.
    ''' fillSubSubject reads cboSubject, and fillTrial reads cboTerm and the Tags of cboAssessment
    ''' and cboSubSubject.
    ''' </summary>
    Private Sub initCombo()
        Call fillCourse()
        Call fillDivision()
        Call fillSubject()
        Call fillSubSubject()
        Call fillAssessment()
        Call fillTerm()
        Call fillTrial()
    End Sub
    Private Sub fillCourse()
        ' DataSource is cleared before Items because a bound combo's Items cannot be changed; the
        ' list is then reloaded from Courses sorted by CourseOrder.
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        Call ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillDivision()
        CboDivison.DataSource = Nothing
        CboDivison.Items.Clear()
        ' A course counts as chosen when its value is neither -99999 nor Nothing; the else
        ' branch's "where 1=2" matches no row, so no divisions are loaded from the table.
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            Call ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, CboDivison, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            Call ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Lists the course subjects of the part found by getCoursePartId that have at least one
    ''' sub-subject trial set up, leaving out subjects whose SubjectStatus is 'O', sorted by
    ''' SlOrder. Each entry's value is CourseSubjectId, which later queries compare with
    ''' USACourseSubSubjectTrial.CourseSubjectId.
    ''' </summary>
    Private Sub fillSubject()

        ' Must run before the query is built, because CoursePartID is spliced into it.
        getCoursePartId()
        cboSubject.DataSource = Nothing
        If cboCourse.SelectedValue = -99999 Then
            Call ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            Call ucboFillBySort("CourseSubjectId", "SubjectName", " USACourseSubject INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE CoursePartId=" & CoursePartID & _
                                " And CourseSubjectId IN (SELECT USACourseSubjectAssessment.CourseSubjectId" &
            vbCrLf & "FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) AND (USASubjectMaster.SubjectStatus)<>'O'", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Lists the distinct sub-subject SubjectIds that trials attach to the chosen course subject,
    ''' sorted by SubSubjectOrder; with no subject chosen, the 1=2 query returns no rows.
    ''' </summary>
    Private Sub fillSubSubject()
        cboSubSubject.DataSource = Nothing
        If cboSubject.SelectedValue = -99999 Then
            Call ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            Call ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial" &
            " ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId" &
            vbCrLf & "            WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & "))", cboSubSubject, conSchool, True, True, False, False, False, "2", "Asc", "USACourseSubSubjectTrial.SubSubjectOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Picks the assessment query by the sub-subject choice: no choice gives an empty list, -9999
    ''' and -9998 filter by the Id list in cboSubSubject.Tag, and a single sub-subject filters by
    ''' its own Id. geSubSubjectId runs first so that the Tag matches the current choice.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        geSubSubjectId()
        If cboSubSubject.SelectedValue = -99999 Then
            Call ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubSubject.SelectedValue = -9999 Or cboSubSubject.SelectedValue = -9998 Then
            Call ucboFillBySort("distinct USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", " (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId)" & _
            " ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & _
            vbCrLf & "WHERE (((USACourseSubjectAssessment.[CourseSubjectId])=" & cboSubject.SelectedValue & ")) AND (USACourseSubSubjectTrial.SubjectId in(" & cboSubSubject.Tag & "))", cboAssessment, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        Else
            Call ucboFillBySort("distinct USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", " (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId)" & _
            " ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & _
            vbCrLf & "WHERE (((USACourseSubjectAssessment.[CourseSubjectId])=" & cboSubject.SelectedValue & ")) AND (USACourseSubSubjectTrial.SubjectId=" & cboSubSubject.SelectedValue & ")", cboAssessment, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Lists the terms used by trials of the chosen assessments and sub-subjects, sorted by
    ''' TermOrder. getAssementId refreshes cboAssessment.Tag before the query reads it, while
    ''' cboSubSubject.Tag keeps whatever the last geSubSubjectId call set.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        getTermId()
        getAssementId()
        If cboSubject.SelectedValue = -99999 Then
            Call ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            Call ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId" & _
            vbCrLf & "WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId) in(" & cboAssessment.Tag & ")) AND (USACourseSubSubjectTrial.SubjectId  in(" & cboSubSubject.Tag & ")))", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Lists the trials that match every earlier choice; the three Tag builders run first so the IN
    ''' lists reflect the current selections. The term is matched by cboTerm.SelectedValue, not by
    ''' its Tag.
    ''' </summary>
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        getTermId()
        getAssementId()
        geSubSubjectId()
        If cboSubSubject.SelectedValue = -99999 Then
            Call ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & _
            vbCrLf & "WHERE (USACourseSubjectTrial.CourseSubjectAssessmentId in(" & cboAssessment.Tag & ") AND USACourseSubjectTrial.TermId in(" & cboTerm.SelectedValue & ") AND USACourseSubSubjectTrial.SubjectId in(" & cboSubSubject.Tag & _
            ") AND USACourseSubSubjectTrial.CourseSubjectId in(" & cboSubject.SelectedValue & "))", cboTrial, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' For -9999, joins the Id column of the entries from position 1 onward with ", "; e.g. entries
    ''' at positions 1 and 2 with Ids 3 and 5 give "3, 5". Any other choice stores the selected
    ''' value itself. viewReport splices the result into the students' DivisionID IN list.
    ''' </summary>
    Private Sub getDivisionId()
        CboDivison.Tag = ""
        If CboDivison.SelectedValue = -9999 Then
            For i As Integer = 1 To CboDivison.Items.Count - 1
                If i = 1 Then
                    Dim rowview As DataRowView = CType(CboDivison.Items(i), DataRowView)
                    CboDivison.Tag = rowview("Id").ToString
                Else
                    Dim rowview As DataRowView = CType(CboDivison.Items(i), DataRowView)
                    CboDivison.Tag += ", " & rowview("Id").ToString
                End If
            Next
        Else
            CboDivison.Tag = CboDivison.SelectedValue
        End If
    End Sub
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then
            For i As Integer = 1 To cboSubject.Items.Count - 1
                If i = 1 Then
                    Dim rowview As DataRowView = CType(cboSubject.Items(i), DataRowView)
                    cboSubject.Tag = rowview("Id").ToString
                Else
                    Dim rowview As DataRowView = CType(cboSubject.Items(i), DataRowView)
                    cboSubject.Tag += ", " & rowview("Id").ToString
                End If
            Next
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Works like getDivisionId, plus a -9998 case in which the custom pick's comma list from
    ''' customSubSubjectId becomes the Tag, so every query filters to the checked sub-subjects.
    ''' </summary>
    Private Sub geSubSubjectId()
        cboSubSubject.Tag = ""
        If cboSubSubject.SelectedValue = -9999 Then
            For i As Integer = 1 To cboSubSubject.Items.Count - 1
                If i = 1 Then
                    Dim rowview As DataRowView = CType(cboSubSubject.Items(i), DataRowView)
                    cboSubSubject.Tag = rowview("Id").ToString
                Else
                    Dim rowview As DataRowView = CType(cboSubSubject.Items(i), DataRowView)
                    cboSubSubject.Tag += ", " & rowview("Id").ToString
                End If
            Next
        ElseIf cboSubSubject.SelectedValue = -9998 Then
            cboSubSubject.Tag = customSubSubjectId
        Else
            cboSubSubject.Tag = cboSubSubject.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Builds cboAssessment.Tag the way getDivisionId builds its Tag; fillTerm, fillTrial and
    ''' viewReport splice it into CourseSubjectAssessmentId IN lists.
    ''' </summary>
    Private Sub getAssementId()
        cboAssessment.Tag = ""
        If cboAssessment.SelectedValue = -9999 Then
            For i As Integer = 1 To cboAssessment.Items.Count - 1
                If i = 1 Then
                    Dim rowview As DataRowView = CType(cboAssessment.Items(i), DataRowView)
                    cboAssessment.Tag = rowview("Id").ToString
                Else
                    Dim rowview As DataRowView = CType(cboAssessment.Items(i), DataRowView)
                    cboAssessment.Tag += ", " & rowview("Id").ToString
                End If
            Next
        Else
            cboAssessment.Tag = cboAssessment.SelectedValue
        End If
    End Sub
    Private Sub getTermId()
        cboTerm.Tag = ""
        If cboTerm.SelectedValue = -9999 Then
            For i As Integer = 1 To cboTerm.Items.Count - 1
                If i = 1 Then
                    Dim rowview As DataRowView = CType(cboTerm.Items(i), DataRowView)
                    cboTerm.Tag = rowview("Id").ToString
                Else
                    Dim rowview As DataRowView = CType(cboTerm.Items(i), DataRowView)
                    cboTerm.Tag += ", " & rowview("Id").ToString
                End If
            Next
        Else
            cboTerm.Tag = cboTerm.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Builds cboTrial.Tag the same way; viewReport splices it into its TrialId IN lists.
    ''' </summary>
    Private Sub getTrialId()
        cboTrial.Tag = ""
        If cboTrial.SelectedValue = -9999 Then
            For i As Integer = 1 To cboTrial.Items.Count - 1
                If i = 1 Then
                    Dim rowview As DataRowView = CType(cboTrial.Items(i), DataRowView)
                    cboTrial.Tag = rowview("Id").ToString
                Else
                    Dim rowview As DataRowView = CType(cboTrial.Items(i), DataRowView)
                    cboTrial.Tag += ", " & rowview("Id").ToString
                End If
            Next
        Else
            cboTrial.Tag = cboTrial.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Looks up the course part with PartId 1 for the chosen course. ExecuteScalar returns the
    ''' first column of the first row, CoursePartId, or Nothing when no row matches, which leaves
    ''' CoursePartID at 0. The query runs twice, once for the test and once for the value.
    ''' </summary>
    Private Sub getCoursePartId()
        Dim strSql As String = Nothing
        Dim cmd As New System.Data.OleDb.OleDbCommand

        CoursePartID = 0
        strSql = "SELECT CoursePartId, PartName FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId" & _
                vbCrLf & "                WHERE CourseID=" & cboCourse.SelectedValue & " and USAPartMaster.PartId=1"
        ' The command is executed without opening conSchool here, so the connection must already
        ' be open.
        cmd = New System.Data.OleDb.OleDbCommand(strSql, conSchool)
        If cmd.ExecuteScalar IsNot Nothing Then
            CoursePartID = cmd.ExecuteScalar
        Else
            CoursePartID = 0
        End If
    End Sub
    ''' <summary>
    ''' Checks course, subject and term in that order and stops at the first one still at -99999,
    ''' showing a message and focusing that combo. Division, sub-subject, assessment and trial are
    ''' not checked here.
    ''' </summary>
    Private Function isValidView() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            Call uMsgE(" Select Course")
            cboCourse.Focus()
            isValidView = False
        ElseIf cboSubject.SelectedValue = -99999 Then
            Call uMsgE(" Select Subject")
            cboSubject.Focus()
            isValidView = False
        ElseIf cboTerm.SelectedValue = -99999 Then
            Call uMsgE(" Select Term")
            cboTerm.Focus()
            isValidView = False
        Else
            isValidView = True
        End If
    End Function
    ''' <summary>
    ''' Stores 1 or 0 under the key that refreshForm reads; any error is reported through errorTrap
    ''' instead of being raised.
    ''' </summary>
    Private Sub saveAdmissNoSettings()
        Try
            If chkAdmission.Checked = True Then
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT-SUBSUBJECT", 1, conReg, Nothing)
            Else
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT-SUBSUBJECT", 0, conReg, Nothing)
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Builds two row sets. str lists each sub-subject, assessment and trial slot for the choices,
    ''' with blank student columns. Sql lists each student of the course and divisions, left-joined
    ''' to their marks for the same choices. The slot rows are appended to the student rows, the
    ''' mark total, percentage and grade are added per trial and per student, and the table and
    ''' parameters go to the report. The admission-number setting is saved whether or not data was
    ''' found.
    ''' </summary>
    Private Sub viewReport()
        Dim rptDS As New Microsoft.Reporting.WinForms.ReportDataSource
        Dim dt As New DataTable
        ' The Tags are rebuilt here because the IN lists below read them, and the selections may
        ' have changed since the last fill.
        geSubSubjectId()
        getTrialId()
        getAssementId()
        getTermId()
        getDivisionId()

        Dim str As String
        Dim strAbs As String = ""
        Dim dt1 As New System.Data.DataTable
        Dim dt2 As New System.Data.DataTable
        Dim dt3 As New System.Data.DataTable
        Dim dt4 As New System.Data.DataTable
        ' The absent character is compared with TrialMark further down, so absent entries add
        ' nothing to the totals.
        strAbs = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        ' The student columns are constants here (empty names, zero Ids, AdmissionNo1 0), so these
        ' rows line up with the student rows under the same column names when merged.
        str = "select * from(SELECT USASubjectMaster.SubjectName AS SubSubjectName, USAAssessmentMaster.AssessmentShort, USATermMaster.TermName, USATrialMaster.TrialName, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.MaxScore, USACourseSubSubjectTrial.CourseSubSubjectTrialId AS CourseSubSubjectTrialId1, USACourseSubSubjectTrial.SubjectId,USACourseSubSubjectTrial.SubSubjectOrder, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TrialId," &
        """"" as Name,0 as ClassNo,0 as CourseID,0 as DivisionID,""""  as Course,"""" as Division,"""" as AdmissionNoActual,0 as AdmissionNo1,0 as CourseSubSubjectTrialId,USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf &
        vbCrLf & "FROM USAAssessmentMaster INNER JOIN (USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN (USASubjectMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON (USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)" & _
        vbCrLf & "WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId) In (" & cboSubSubject.Tag & ")) AND ((USACourseSubjectTrial.CourseSubjectAssessmentId) In (" & cboAssessment.Tag & ")) AND ((USACourseSubjectTrial.TrialId) In (" & cboTrial.Tag & ")) AND ((USATermMaster.TermId)=" & cboTerm.SelectedValue & "))) as r1 ORDER BY r1.SubSubjectOrder,r1.AssessmentOrder, r1.TrialOrder "
        ' When Mark is null, TrialGrade, TrialMark and TrialPer hold the absent character for
        ' attendance "A" and an empty string otherwise; a recorded mark gives the grade name, the
        ' mark and the percentage. The left join keeps students with no marks, whose mark columns
        ' come back null, and AdmissionNo1 repeats q1.AdmissionNo so the per-student filters below
        ' also work for them.
        Dim Sql As String = "select *,q1.AdmissionNo as AdmissionNo1 from(" &
        "SELECT Students.AdmissionNo, Students.Name as Name, Students.ClassNo, Students.CourseID, Students.DivisionID, Courses.Description AS Course, Divisions.Description AS Division, Students.AdmissionNoActual" & vbCrLf &
        "FROM (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN Divisions ON (Divisions.DivisionId = Students.DivisionId) AND (Courses.CourseId = Divisions.CourseId) AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Divisions.CourseID)" & _
        vbCrLf & "WHERE (((Students.CourseID)=" & cboCourse.SelectedValue & ") AND ((Students.DivisionID) In (" & CboDivison.Tag & ")))" &
        ") as q1 left join " &
        vbCrLf & vbCrLf &
        "(" &
        "SELECT *" & vbCrLf &
        "FROM (SELECT USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubjectMaster.SubjectName AS SubSubjectName, USAAssessmentMaster.AssessmentShort, USATermMaster.TermName," & _
        vbCrLf & " USATrialMaster.TrialName, USASubSubjectTrialMarkEntryDet.Mark, USAGradeMaster.GradeName,CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.Mark)," &
        vbCrLf & "IIf(USASubSubjectTrialMarkEntryDet.Attendance=""A""," & strSQL(strAbs) & ",""""),USAGradeMaster.GradeName)) AS TrialGrade,CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.Mark)," & vbCrLf &
        "IIf(USASubSubjectTrialMarkEntryDet.Attendance=""A""," & strSQL(strAbs) & ",""""),USASubSubjectTrialMarkEntryDet.Mark)) AS TrialMark," & vbCrLf &
        "USASubSubjectTrialMarkEntryDet.MarkInPer, CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.Mark)," & vbCrLf &
        "IIf(USASubSubjectTrialMarkEntryDet.Attendance=""A""," & strSQL(strAbs) & ",""""),USASubSubjectTrialMarkEntryDet.MarkInPer)) AS TrialPer," & vbCrLf &
        "USASubSubjectTrialMarkEntryDet.GradeId, USASubSubjectTrialMarkEntryDet.Attendance, USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectId," & vbCrLf &
        "USACourseSubSubjectTrial.SubjectId,USACourseSubSubjectTrial.SubSubjectOrder, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.TermId, USACourseSubSubjectTrial.MaxScore,USACourseSubjectAssessment.AssessmentOrder,USACourseSubjectTrial.TrialOrder" & vbCrLf & vbCrLf & vbCrLf & vbCrLf &
        "FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN ((((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId =" & vbCrLf &
        " USACourseSubjectAssessment.AssessmentId) INNER JOIN (USASubjectMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON " & vbCrLf &
        "USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId) ON " & vbCrLf &
        "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USASubSubjectTrialMarkEntry ON " & vbCrLf &
        "USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) INNER JOIN (USAGradeMaster RIGHT JOIN ((Courses " & vbCrLf &
        "INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN (USASubSubjectTrialMarkEntryDet " & vbCrLf &
        "INNER JOIN Students ON USASubSubjectTrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = " & vbCrLf &
        "Students.DivisionID) AND (Courses.CourseID = Students.CourseID)) ON USAGradeMaster.GradeId = USASubSubjectTrialMarkEntryDet.GradeId) ON " & vbCrLf &
        "USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) ON USATermMaster.TermId = " & vbCrLf &
        "USASubSubjectTrialMarkEntry.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId)" & vbCrLf & vbCrLf &
        "WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId) In (" & cboSubSubject.Tag & ")) AND ((USACourseSubjectTrial.CourseSubjectAssessmentId) In (" & cboAssessment.Tag & ")) AND ((USACourseSubjectTrial.TrialId) In (" & cboTrial.Tag & ")) AND ((USACourseSubjectTrial.TermId) In (" & cboTerm.SelectedValue & ")))" & vbCrLf &
        ")" &
        "  AS p1  on  q1.AdmissionNo=p1.AdmissionNo ORDER BY p1.SubSubjectOrder,p1.AssessmentOrder,p1.TrialOrder"

        dt1 = getDataTable(str, conSchool, Nothing)
        ' dt2 sums MaxScore per trial over the slot query; e.g. two sub-subjects with maximums of
        ' 10 and 20 in one trial give SumOfMaxScore 30.
        dt2 = getDataTable("SELECT  Q3.AssessmentShort,Q3.TrialName,Q3.TrialId, Sum(Q3.MaxScore) AS SumOfMaxScore" & vbCrLf &
                               "FROM (" & str & ") as Q3" &
                               " GROUP BY Q3.TrialName, Q3.AssessmentShort,Q3.TrialId", conSchool, Nothing)


        dt = getDataTable(Sql, conSchool, Nothing)

        ' With no student rows, the slot rows alone never reach the viewer.
        If dt.Rows.Count <> 0 Then
            Dim dr As DataRow()
            ' dt has no primary key, so Merge appends the slot rows and adds any columns dt lacks.
            ' Each TrialId in dt2 therefore has at least one row in dt, which CopyToDataTable
            ' below relies on, because it throws on an empty selection.
            dt.Merge(dt1)
            ' Every row of a trial, whether student or slot, gets that trial's summed maximum. A
            ' column added by name alone is a string column, so the arithmetic below converts the
            ' text back.
            dt.Columns.Add("AssTotal")

            For i As Integer = 0 To dt2.Rows.Count - 1

                dr = dt.Select("TrialId=" & dt2.Rows(i)("TrialId"))

                For j As Integer = 0 To dr.Length - 1
                    dr(j).SetField("AssTotal", dt2.Rows(i).Item("SumOfMaxScore"))
                Next
            Next

            Dim row() As DataRow
            Dim total As Double
            Dim Per As Decimal
            Dim grd As Object

            dt.Columns.Add("AssMarkTotal")
            dt.Columns.Add("AssPer")
            dt.Columns.Add("AssGrade")

            For k As Integer = 0 To dt2.Rows.Count - 1
                ' dt3 holds one trial's rows and dt4 holds their distinct AdmissionNo1 values; the
                ' slot rows share AdmissionNo1 0 and are handled as one more group.
                dt3 = dt.Select("TrialId=" & dt2.Rows(k)("TrialId")).CopyToDataTable()
                dt4 = dt3.DefaultView.ToTable(True, "AdmissionNo1")
                For l As Integer = 0 To dt4.Rows.Count - 1
                    row = dt3.Select("AdmissionNo1=" & dt4.Rows(l).Item("AdmissionNo1"))
                    total = 0
                    Per = 0
                    ' Per is recomputed after each row from the running total, so it ends as the
                    ' whole total over AssTotal; e.g. marks 8 and 7 with AssTotal 30 give total 15
                    ' and Per ourRound(50). Null marks and the absent character add nothing.
                    For i1 As Integer = 0 To row.Count - 1
                        If Not IsDBNull(row(i1).Item("TrialMark")) Then
                            If row(i1).Item("TrialMark") <> strAbs Then
                                total += row(i1).Item("TrialMark")
                            End If
                        End If
                        If Not IsDBNull(row(i1).Item("AssTotal")) Then
                            Per = ourRound((total / row(i1).Item("AssTotal")) * 100)
                        End If
                    Next

                    ' Writes the results back to this student's rows for this trial in dt, not to
                    ' the copy in dt3.
                    dr = dt.Select("AdmissionNo1=" & dt4.Rows(l).Item("AdmissionNo1") & " And TrialId=" & dt2.Rows(k)("TrialId"))

                    For a As Integer = 0 To dr.Length - 1
                        dr(a).SetField("AssMarkTotal", total)
                        dr(a).SetField("AssPer", Per)
                        ' The grade is the GradeName whose percentage band, for the grade type of
                        ' the course's part 1, contains Per; the lookup runs once per row with the
                        ' same arguments.
                        grd = getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & Per & " And MaxPercentage >= " & Per & "", Nothing, Nothing)
                        dr(a).SetField("AssGrade", grd)
                    Next
                Next
            Next

            If dt.Rows.Count > 0 Then
                Dim prm8497 As New Hashtable
                prm8497.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
                prm8497.Add("StrPlace", gSchoolPlace)
                prm8497.Add("StrCourse", cboCourse.Text)
                prm8497.Add("StrSubject", cboSubject.Text)
                prm8497.Add("StrTerm", cboTerm.Text)
                ' strGrade, strMark and strAdmNo pass the three checkboxes to the report as
                ' booleans.
                If chkGrade.Checked = True Then
                    prm8497.Add("strGrade", True)
                Else
                    prm8497.Add("strGrade", False)
                End If
                If chkMarkOnly.Checked = True Then
                    prm8497.Add("strMark", True)
                Else
                    prm8497.Add("strMark", False)
                End If
                If chkAdmission.Checked = True Then
                    prm8497.Add("strAdmNo", True)
                Else
                    prm8497.Add("strAdmNo", False)
                End If

                ' strSubSubCount counts the Ids in cboSubSubject.Tag: "3, 5" gives 2, and a single
                ' selected value gives 1.
                Dim Arr() As String = CStr(cboSubSubject.Tag).Split(","c)
                prm8497.Add("strSubSubCount", Arr.Count)

                ViewRpt(rvSubSubjectMarkEntryReport, dt, "dsSubSubjectMarkEntryReport", "rdlcSubSubjectMarkEntryReport.rdlc", prm8497)
                rvSubSubjectMarkEntryReport.Visible = True
            Else
                rvSubSubjectMarkEntryReport.Visible = False
                uMsgE("No Data For Specified Condition")
            End If
        Else
            rvSubSubjectMarkEntryReport.Visible = False
            uMsgE("No Data For Specified Condition")
        End If
        Call saveAdmissNoSettings()
    End Sub


#Region "Form Events"
    ''' <summary>
    ''' Runs init and then focuses the course combo, so the Enter-key chain starts there; errors go
    ''' to errorTrap.
    ''' </summary>
    Private Sub frmSubSubjectMarkEntryReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call init()
            cboCourse.Focus()
            Call getFormOptions("Avoid_Non-Promotion_Subject", "frmTrialMarkEntryRpt", "UnCheck")
            rvSubSubjectMarkEntryReport.RefreshReport()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Runs the whole cascade only when the user changed the course, that is, while cboCourse is
    ''' the active control. The fills change the other combos' selections, but those handlers skip
    ''' because cboCourse still holds focus. Any course change hides the report so it does not show
    ''' data for the old course.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                    Call fillDivision()
                    Call fillSubject()
                    Call fillSubSubject()
                    Call fillAssessment()
                    Call fillTerm()
                    Call fillTrial()
                    cboCourse.Focus()
                End If
                rvSubSubjectMarkEntryReport.Visible = False
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The division is used only by viewReport, so a change just hides the report.
    ''' </summary>
    Private Sub CboDivison_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboDivison.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "CboDivison" And cboCourse.SelectedValue <> Nothing Then
                    CboDivison.Focus()
                End If
            End If
            rvSubSubjectMarkEntryReport.Visible = False
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Refills every combo below the subject, in cascade order.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboSubject" And cboSubject.SelectedValue <> Nothing Then
                    Call fillSubSubject()
                    Call fillAssessment()
                    Call fillTerm()
                    Call fillTrial()
                    cboSubject.Focus()
                End If
                rvSubSubjectMarkEntryReport.Visible = False
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' For -9998, opens the custom picker with the previous pick checked; cmbString is set after
    ''' listCheck, which takes the name as an argument. Any other real choice discards the stored
    ''' custom pick and refills assessments, terms and trials. A value of -99999 or Nothing only
    ''' hides the report.
    ''' </summary>
    Private Sub cboSubSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubSubject.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If (ActiveControl.Name = "cboSubSubject" And cboSubSubject.SelectedValue <> Nothing) AndAlso (cboSubSubject.SelectedValue <> -99999 And cboSubSubject.SelectedValue <> Nothing) Then
                    ctrl = cboSubSubject
                    If cboSubSubject.SelectedValue = -9998 Then
                        chkCustomSelectAll.Checked = False
                        Call listCheck(clscustomarray.SubSubject, cboSubSubject)
                        Call showSelectCustom(cboSubSubject)
                        cmbString = clscustomarray.SubSubject
                        cboSubSubject.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        pnlCustom.Visible = False
                        Call UEnableControls(True, cboCourse, CboDivison, cboSubject, cboSubSubject, cboAssessment, cboTerm, cboTrial, chkAdmission, chkGrade, btnView, chkMarkOnly, btnRefresh, btnClose)
                        Call contentDelete(clscustomarray.SubSubject)
                        Call fillAssessment()
                        Call fillTerm()
                        Call fillTrial()
                    End If
                End If
                rvSubSubjectMarkEntryReport.Visible = False
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' A new assessment changes which terms and trials exist, so both are refilled in that order.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboAssessment" And cboAssessment.SelectedValue <> Nothing Then
                    Call fillTerm()
                    Call fillTrial()
                    cboAssessment.Focus()
                End If
                rvSubSubjectMarkEntryReport.Visible = False
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' fillTrial filters by cboTerm.SelectedValue, so a term change refills only the trials.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboTerm" And cboTerm.SelectedValue <> Nothing Then
                    Call fillTrial()
                    cboTerm.Focus()
                End If
                rvSubSubjectMarkEntryReport.Visible = False
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboTrial" And cboTrial.SelectedValue <> Nothing Then
                    cboTrial.Focus()
                End If
                rvSubSubjectMarkEntryReport.Visible = False
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus down the form: course, division, subject, sub-subject, assessment, term,
    ''' trial, then the three checkboxes, View and Refresh.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboDivison.Focus()
        End If
    End Sub

    Private Sub CboDivison_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubSubject.Focus()
        End If
    End Sub

    Private Sub cboSubSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboAssessment.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkAdmission.Focus()
        End If
    End Sub

    Private Sub chkAdmission_KeyDown(sender As Object, e As KeyEventArgs) Handles chkAdmission.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkGrade.Focus()
        End If
    End Sub
    Private Sub chkGrade_KeyDown(sender As Object, e As KeyEventArgs) Handles chkGrade.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkMarkOnly.Focus()
        End If
    End Sub
    Private Sub chkMarkOnly_KeyDown(sender As Object, e As KeyEventArgs) Handles chkMarkOnly.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub
    Private Sub btnView_KeyDown(sender As Object, e As KeyEventArgs) Handles btnView.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnRefresh.Focus()
        End If
    End Sub
#End Region
#Region "Command Button "
    ''' <summary>
    ''' Runs the report only when isValidView passes; any error is shown through errorTrap.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() = True Then
                Call viewReport()
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Restores the starting state and refills every combo, with a wait cursor during the reload.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            Call refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' chkGrade and chkMarkOnly exclude each other: checking one clears the other, and either
    ''' change hides the report.
    ''' </summary>
    Private Sub chkGrade_CheckedChanged(sender As Object, e As EventArgs) Handles chkGrade.CheckedChanged
        If chkGrade.Checked = True Then
            chkMarkOnly.Checked = False
        End If
        rvSubSubjectMarkEntryReport.Visible = False
    End Sub
    Private Sub chkMarkOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkMarkOnly.CheckedChanged
        If chkMarkOnly.Checked = True Then
            chkGrade.Checked = False
        End If
        rvSubSubjectMarkEntryReport.Visible = False
    End Sub
    ''' <summary>
    ''' With chkLod at 0, a user change of select-all checks or unchecks every item.
    ''' lstCustom_ItemCheck sets chkLod to 1 around its own change so the items are left alone, and
    ''' chkLod is reset to 0 on each pass.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True
                    Next
                Else
                    For i As Integer = 0 To lstCustom.Items.Count - 1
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
    ''' ItemCheck fires before the item's state changes, so the item being changed is judged by
    ''' e.NewValue and the others by Checked. Unchecking an item, or finding another one unchecked,
    ''' clears select-all without touching the items; e.g. with two of three items checked, checking
    ''' the third sets select-all.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For i As Integer = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    If e.NewValue = CheckState.Unchecked Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    If Not lstCustom.Items(i).Checked = True Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next
            ' chkLod is 0 here, so if this changes select-all, its handler checks every item;
            ' apart from the one being changed, they are already checked.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Applies the pick. With at least one item checked, the stored row is replaced and the lists
    ''' are refilled; with none, the combo falls back to -9999 and the stored row is dropped.
    ''' Setting ctrl.SelectedValue here does not refill through the combo's handler, because the
    ''' combo is not the active control, so the fills are called directly.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            Call customOKk()
            If index > 0 Then
                If cmbString = clscustomarray.SubSubject Then
                    Call contentDelete(clscustomarray.SubSubject)
                    Call customAdd(clscustomarray.SubSubject, strarray)
                    Call fillAssessment()
                    Call fillTerm()
                    Call fillTrial()
                End If
            Else
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.SubSubject Then
                    Call contentDelete(clscustomarray.SubSubject)
                    Call fillAssessment()
                    Call fillTerm()
                    Call fillTrial()
                End If
            End If
            ' With select-all checked, the combo is set to -9998, so geSubSubjectId takes the
            ' stored list that holds every item's Id.
            If chkCustomSelectAll.Checked = True Then
                ctrl.SelectedValue = -9998
                If cmbString = clscustomarray.SubSubject Then
                    Call fillAssessment()
                    Call fillTerm()
                    Call fillTrial()
                End If
            End If
            ctrl.Focus()
            pnlCustom.Visible = False
            If ctrl.Name = "cboSubSubject" Then
                Call UEnableControls(True, cboCourse, CboDivison, cboSubject, cboAssessment, cboSubSubject, cboTerm, cboTrial, chkAdmission, chkGrade, btnView, chkMarkOnly, btnRefresh, btnClose)
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Closes the panel without applying changes. cont becomes 1 when a stored row exists for
    ''' cmbString (column 0 is Name), which keeps the earlier pick; without one, the combo returns
    ''' to -9999.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False
        Call UEnableControls(True, cboCourse, CboDivison, cboSubSubject, cboSubject, cboAssessment, cboTrial, cboTerm, chkAdmission, chkGrade, btnView, chkMarkOnly, btnRefresh, btnClose)
        Dim cont As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    cont = 1
                End If
            Next
        Else
            ' With no stored rows at all, cboSubSubject is reset directly.
            cboSubSubject.SelectedValue = -9999
        End If
        If cont = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.SubSubject And ctrl.SelectedIndex = -1 Then
                Call contentDelete(clscustomarray.SubSubject)
            End If
            ctrl.SelectedValue = -9999
        End If
        chkCustomSelectAll.Checked = False
    End Sub

    ''' <summary>
    ''' Hides the report so it is rebuilt with the new admission-number option.
    ''' </summary>
    Private Sub chkAdmission_CheckedChanged(sender As Object, e As EventArgs) Handles chkAdmission.CheckedChanged
        rvSubSubjectMarkEntryReport.Visible = False
    End Sub

End Class
