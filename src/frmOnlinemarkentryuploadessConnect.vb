' Lets the user narrow online mark-entry upload records by course, division, term, subject, trial,
' staff, upload status and download status, then shows them in an RDLC report viewer. The filter
' combos cascade in that order: changing one clears saved custom picks for it and the levels after
' it, rebuilds each combo's Tag as a comma-separated id list, and refills the later combos from
' the database. Across the combos, the value -9999 is read as All and -9998 as Custom, which opens
' a checkbox panel whose picks are kept in dsCustom and the custom*Id fields. btnView_Click
' refreshes every Tag and calls viewReport, which merges two queries, adds ordering and serial
' numbers, and feeds the report.
Imports Microsoft.Reporting.WinForms

Public Class frmOnlinemarkentryuploadessConnect

    ''' <summary>
    ''' Scratch SQL text shared by fillDivision, fillSubject and viewReport; each of them assigns it
    ''' fresh before use, so no value carries over between calls.
    ''' </summary>
    Dim strQry As String
    ''' <summary>
    ''' Ids of the ticked rows in lstCustom, written by customOKk from slot 0 upward; the array has
    ''' slots 0 to 100, and after a pass only the first index entries are meaningful.
    ''' </summary>
    Dim strarray(100) As Integer
    Dim cntArray(1) As Integer
    Dim txtVl, cntCont, membCnt As Integer
    Dim rowchecknum As Integer
    ''' <summary>
    ''' index is the count of ids that the last customOKk call placed in strarray; customAdd loops
    ''' to index - 1, and btnCustomOK_Click treats zero as nothing ticked.
    ''' </summary>
    Dim index, contn1, index1 As Integer
    ''' <summary>
    ''' Holds one table, created by customok, with Name, Condition and Id columns; each row records
    ''' the saved custom pick for one filter level, keyed by a clscustomarray name, and listCheck
    ''' reads Id back to re-tick the list.
    ''' </summary>
    Private dsCustom As New DataSet
    ''' <summary>
    ''' Comma-joined ids from the last custom pick for each level, for example "3,8,11"; getCourseId
    ''' and its siblings copy them into the combo Tag while that combo sits on -9998.
    ''' </summary>
    Dim customCourseId, customDivId, customTrialId, customTermId, customSubjectId As String
    ''' <summary>
    ''' Ids split out of a saved dsCustom row by listCheck and used to re-tick matching rows in
    ''' lstCustom; the combo handlers clear it when a single value is chosen.
    ''' </summary>
    Dim arrayId As Array
    ''' <summary>
    ''' The filter combo whose custom panel is open, set by each combo handler before
    ''' showSelectCustom runs; the OK and Cancel handlers reset its value and re-enable the other
    ''' controls through it.
    ''' </summary>
    Dim ctrl As ComboBox
    ''' <summary>
    ''' Guard flag: it is 1 while lstCustom_ItemCheck unticks the select-all box, so that
    ''' chkCustomSelectAll_CheckedChanged does not then untick every list row.
    ''' </summary>
    Dim chkLod As Integer
    ''' <summary>
    ''' cmbString names the level, as a clscustomarray value, whose custom panel is open; customAdd
    ''' and both panel buttons branch on it.
    ''' </summary>
    Dim cmbString, cmbsubString As String
    ''' <summary>
    ''' Its Course, Division, Term, Subject, Trial and Assessment members serve as the keys stored
    ''' in dsCustom's Name column and compared with cmbString.
    ''' </summary>
    Dim clscustomarray As New clsCustomArray

    ''' <summary>
    ''' Order matters here: customok must create dsCustom's table before refreshForm calls
    ''' contentDelete on Tables(0), and listLoad sets up the list columns that listCheck later
    ''' fills.
    ''' </summary>
    Private Sub init()
        initForm()
        customok()
        listLoad()
        refreshForm()
    End Sub

    ''' <summary>
    ''' Both status lists are appended to without being cleared, so a second call would repeat each
    ''' item; only init calls this, and refreshForm just reselects the defaults.
    ''' </summary>
    Private Sub initForm()
        showTitleIcon(Me)

        fillUploadstatus()
        fillDownloadstatus()
    End Sub

    ''' <summary>
    ''' Returns the form to its starting state: it hides the report and the custom panel, re-enables
    ''' every filter, drops all saved custom picks, refills the combos and reselects COMPLETED and
    ''' NO. It runs at load and from btnRefresh_Click.
    ''' </summary>
    Private Sub refreshForm()

        rvUploadRpt.Visible = False
        chkCustomSelectAll.Visible = False
        chkCustomSelectAll.Checked = False
        PnlCustom.Visible = False
        uEnableControls(True, cboCourse, cboDivision, cboTerm, cboTrial, cboSubject, cboUser, cboUploadStatus, cboDownloadStatus, btnView)
        chkCustomSelectAll.Checked = False
        contentDelete(clscustomarray.Course)
        contentDelete(clscustomarray.Division)
        contentDelete(clscustomarray.Assessment)
        contentDelete(clscustomarray.Trial)
        contentDelete(clscustomarray.Subject)
        contentDelete(clscustomarray.Term)
        ' initCombo refills in cascade order, so each later fill reads Tags that the earlier fills
        ' have just rebuilt.
        initCombo()
        cboUploadStatus.SelectedItem = "COMPLETED"
        cboDownloadStatus.SelectedItem = "NO"
        cboCourse.Focus()

    End Sub

    ''' <summary>
    ''' The call order is required: fillDivision, fillTerm, fillSubject and fillTrial rebuild the
    ''' Tags of the earlier combos through the get*Id methods, while fillUser reads the course and
    ''' division Tags without rebuilding them.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        fillSubject()
        fillTrial()
        fillUser()
    End Sub

    ''' <summary>
    ''' Clearing DataSource detaches the old binding before ucboFillBySort rebinds the course list.
    ''' </summary>
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, True, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    ''' <summary>
    ''' Builds the division list for the course ids in cboCourse.Tag, sorted by course order and
    ''' then by division order; getCourseId runs first so the Tag matches the current course
    ''' selection.
    ''' </summary>
    Private Sub fillDivision()
        getCourseId()
        cboDivision.DataSource = Nothing
        If cboCourse.Tag <> Nothing Then
            strQry = "SELECT Divisions.DivisionID as Id , Divisions.Description AS DDD
                    FROM Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)
                    WHERE (((Courses.CourseID) In (" & cboCourse.Tag & ")))
                    ORDER BY Courses.CourseOrder, Divisions.SlOrder"
            ' The query returns an Id and a DDD column, which ValueMember and DisplayMember use
            ' below.
            Dim dt = getDataTable(strQry, conSchool, Nothing)
            Dim sRow = dt.NewRow
            sRow(0) = -9998
            sRow(1) = "(Custom...)"
            Dim snRow = dt.NewRow
            snRow(0) = -9999
            snRow(1) = "All"
            ' The Custom row is inserted at position 0 and then the All row is inserted at
            ' position 0 too, which leaves All at index 0 and (Custom...) at index 1; listCheck
            ' relies on this by starting its copy at index 2.
            dt.Rows.InsertAt(sRow, 0)
            dt.Rows.InsertAt(snRow, 0)
            ' ValueMember is set after binding so SelectedValue returns the Id column, which the
            ' -9999 and -9998 tests and getDivisionId read.
            cboDivision.DataSource = dt
            cboDivision.ValueMember = "Id"
            cboDivision.DisplayMember = "DDD"
        Else
            ' Without course ids the "where 1=2" clause returns no rows, so the division combo is
            ' bound but empty.
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)

        End If
    End Sub

    ''' <summary>
    ''' Lists the distinct terms that have a trial set up for a subject of the chosen courses,
    ''' narrowed by the chosen division ids through the Divisions join. It needs both the course and
    ''' division Tags; otherwise the 1=2 query gives an empty term list.
    ''' </summary>
    Private Sub fillTerm()
        getCourseId()
        getDivisionId()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        If cboCourse.Tag <> Nothing And cboDivision.Tag <> Nothing Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "(Courses INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID) Where (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) AND ((Divisions.DivisionID) In (" & cboDivision.Tag & ")))", cboTerm, conSchool, True, True, False, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)

        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Subjects are listed only when the course or the division is a single real value (neither
    ''' -9999 nor -9998); in every other case the 1=2 fill leaves the combo empty. The subquery
    ''' keeps only the course subjects that have at least one trial.
    ''' </summary>
    Private Sub fillSubject()
        getCourseId()
        getDivisionId()
        cboSubject.DataSource = Nothing
        ' Example: course All with division 12 passes the second group; course All with division
        ' All fails both groups, and so does Custom on both.
        If (cboCourse.Tag <> Nothing And cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> -9998) Or (cboDivision.Tag <> Nothing And cboDivision.SelectedValue <> -9999 And cboDivision.SelectedValue <> -9998) Then
            strQry = "SELECT Distinct USACourseSubject.CourseSubjectId as Id, USASubjectMaster.SubjectName as DDD,USAPartMaster.PartOrder, USACourseSubject.SlOrder
                        FROM  (Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN (USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON Courses.CourseId = USACoursePart.CourseId
                        WHERE (((USACourseSubject.CourseSubjectId) In (SELECT USACourseSubjectAssessment.CourseSubjectId From USACourseSubjectAssessment INNER Join USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) AND ((USACoursePart.CourseId) In (" & cboCourse.Tag & ")) AND (([Divisions].[DivisionID]) In (" & cboDivision.Tag & ")))"
            Dim dt = getDataTable(strQry, conSchool, Nothing)
            ' Sorting by PartOrder and then SlOrder happens before the All and Custom rows are
            ' inserted, so those two stay at the top no matter how the subjects sort.
            If dt.Rows.Count > 0 Then
                dt.DefaultView.Sort = "PartOrder ASC,SlOrder ASC"
                dt = dt.DefaultView.ToTable()
            End If
            Dim sRow = dt.NewRow
            sRow(0) = -9998
            sRow(1) = "(Custom...)"
            Dim snRow = dt.NewRow
            snRow(0) = -9999
            snRow(1) = "All"
            dt.Rows.InsertAt(sRow, 0)
            dt.Rows.InsertAt(snRow, 0)
            cboSubject.DataSource = dt
            cboSubject.ValueMember = "Id"
            cboSubject.DisplayMember = "DDD"
        Else
            ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Trials need the course, division and term Tags, and the subject Tag adds a further filter
    ''' only when it is present. All four getters run first so the Tags reflect the current
    ''' selections.
    ''' </summary>
    Private Sub fillTrial()
        getCourseId()
        getDivisionId()
        getTermId()
        getSubjectId()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()

        If cboCourse.Tag <> Nothing And cboDivision.Tag <> Nothing And cboTerm.Tag <> Nothing Then
            ' With subjects chosen, trials are limited to those set up for the listed course
            ' subjects; otherwise any subject of the chosen courses counts.
            If cboSubject.Tag <> Nothing Then
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "(Courses INNER JOIN (USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID) WHERE (((USACoursePart.CourseId) In (" & cboCourse.Tag & ")) AND ((USACourseSubjectTrial.TermId) In (" & cboTerm.Tag & ")) AND ((USACourseSubject.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((Divisions.DivisionID) In (" & cboDivision.Tag & ")))", cboTrial, conSchool, True, True, False, False, False, 2, "Asc", "", Nothing)

            Else
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "(Courses INNER JOIN (USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID) WHERE (((USACoursePart.CourseId) In (" & cboCourse.Tag & ")) AND ((USACourseSubjectTrial.TermId) In (" & cboTerm.Tag & ")) AND ((Divisions.DivisionID) In (" & cboDivision.Tag & ")))", cboTrial, conSchool, True, True, False, False, False, 2, "Asc", "", Nothing)
            End If
        Else
            ' If any of course, division or term has no id list, the 1=2 query leaves the trial
            ' combo empty.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Reads cboCourse.Tag and cboDivision.Tag without refreshing them, so callers must run the
    ''' getters, or a fill that calls them, beforehand. Only staff who appear in the upload table
    ''' are listed.
    ''' </summary>
    Private Sub fillUser()
        cboUser.DataSource = Nothing
        ' Division ids filter the list whenever division is not All; course ids filter it only
        ' when division is All and course is not; with both on All, every staff member in the
        ' upload table is listed. Custom (-9998) counts as not All and uses the custom Tag.
        If cboCourse.SelectedValue <> -9999 And cboDivision.SelectedValue <> -9999 Then
            ucboFillBySort("DISTINCT USAUploadMarkEntryeSSOnline.StaffId", "Staffs.Name", "(USAUploadMarkEntryeSSOnline INNER JOIN Staffs ON USAUploadMarkEntryeSSOnline.StaffId = Staffs.StaffID) INNER JOIN Divisions ON USAUploadMarkEntryeSSOnline.DivisionId = Divisions.DivisionID WHERE USAUploadMarkEntryeSSOnline.DivisionId In(" & cboDivision.Tag & ")", cboUser, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        ElseIf cboDivision.SelectedValue <> -9999 And cboCourse.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USAUploadMarkEntryeSSOnline.StaffId", "Staffs.Name", "(USAUploadMarkEntryeSSOnline INNER JOIN Staffs ON USAUploadMarkEntryeSSOnline.StaffId = Staffs.StaffID) INNER JOIN Divisions ON USAUploadMarkEntryeSSOnline.DivisionId = Divisions.DivisionID WHERE USAUploadMarkEntryeSSOnline.DivisionId In(" & cboDivision.Tag & ")", cboUser, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        ElseIf cboDivision.SelectedValue = -9999 And cboCourse.SelectedValue <> -9999 Then
            ucboFillBySort("DISTINCT USAUploadMarkEntryeSSOnline.StaffId", "Staffs.Name", "(USAUploadMarkEntryeSSOnline INNER JOIN Staffs ON USAUploadMarkEntryeSSOnline.StaffId = Staffs.StaffID) INNER JOIN Divisions ON USAUploadMarkEntryeSSOnline.DivisionId = Divisions.DivisionID Where Divisions.CourseId In(" & cboCourse.Tag & ")", cboUser, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USAUploadMarkEntryeSSOnline.StaffId", "Staffs.Name", "USAUploadMarkEntryeSSOnline INNER JOIN  Staffs ON USAUploadMarkEntryeSSOnline.StaffId = Staffs.StaffID", cboUser, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' A fixed list of upload states; viewReport compares the selected text with UploadStatus.
    ''' </summary>
    Private Sub fillUploadstatus()
        cboUploadStatus.DataSource = Nothing
        cboUploadStatus.Items.Add("COMPLETED")
        cboUploadStatus.Items.Add("QUEUED")
        cboUploadStatus.Items.Add("FAILED")
        cboUploadStatus.SelectedItem = "COMPLETED"
    End Sub

    ''' <summary>
    ''' The YES and NO choices, which viewReport turns into the stored codes "Y" and "N".
    ''' </summary>
    Private Sub fillDownloadstatus()
        cboDownloadStatus.DataSource = Nothing
        cboDownloadStatus.Items.Add("YES")
        cboDownloadStatus.Items.Add("NO")
        cboDownloadStatus.SelectedItem = "NO"
    End Sub

    ''' <summary>
    ''' Builds the report table in stages: upload rows without a sub-subject, then rows with one
    ''' appended in the same column order, then staff names, trial, tool and sub-subject orders, a
    ''' sort, serial numbers and the flags that tell the report which optional columns to show.
    ''' Every filter comes from the combo Tags and selections, so btnView_Click refreshes the Tags
    ''' first. If the merged table is empty, it hides the viewer and shows a message.
    ''' </summary>
    Private Sub viewReport()
        Dim strUser, strCondDivSubj, strCondDivSubSubj As String
        Dim intUser As Integer
        Dim intTool, intOptionSub, intSubjSubj As Integer

        Dim dtbDivSubj As New DataTable
        Dim dtbUser As New DataTable
        Dim dtbDivSubSubj As New DataTable
        Dim dtbTool As New DataTable
        Dim dtbMain As New DataTable
        Dim dtbItem As New DataTable
        Dim dtbSubject As New DataTable


        ' Each condition string starts with a no-op term, so every later piece can begin with And;
        ' strUser starts with " 1=1" because it sits alone inside WHERE ( ).
        strCondDivSubj = "And 1=1"
        strCondDivSubSubj = "And 1=1"
        strUser = " 1=1"
        ' Assigning Nothing to an Integer gives 0, so these counters start at zero.
        intTool = Nothing
        intOptionSub = Nothing
        intSubjSubj = Nothing

        Dim hsParam As Hashtable = New Hashtable

        ' Each Tag, when set, is a comma list placed straight into IN(...); for example a division
        ' Tag "4, 7" adds And ((...DivisionId) In (4, 7)).
        If cboSubject.Tag <> Nothing Then
            strCondDivSubj = strCondDivSubj & " And ((USAUploadMarkEntryeSSOnline.CourseSubjectId) In (" & cboSubject.Tag & "))"
        End If

        If cboTerm.Tag <> Nothing Then
            strCondDivSubj = strCondDivSubj & " And ((USAUploadMarkEntryeSSOnline.TermId) In (" & cboTerm.Tag & "))"
        End If

        If cboDivision.Tag <> Nothing Then
            strCondDivSubj = strCondDivSubj & " And ((USAUploadMarkEntryeSSOnline.DivisionId) In (" & cboDivision.Tag & "))"
        End If
        If cboTrial.Tag <> Nothing Then
            strCondDivSubj = strCondDivSubj & " And ((USAUploadMarkEntryeSSOnline.TrialId) In (" & cboTrial.Tag & "))"
        End If

        ' The user combo value is added as a single StaffId; a value of -9999 skips the staff
        ' filter.
        If cboUser.SelectedValue <> -9999 Then
            strCondDivSubj = strCondDivSubj & " And USAUploadMarkEntryeSSOnline.StaffId= " & cboUser.SelectedValue
        End If

        If cboUploadStatus.SelectedValue <> -9999 Then
            strCondDivSubj = strCondDivSubj & " And USAUploadMarkEntryeSSOnline.UploadStatus= " & strSQL(cboUploadStatus.Text)
        End If

        ' The download filter is added only for COMPLETED uploads: YES maps to the stored "Y", and
        ' any other selection to "N". For QUEUED and FAILED, cboUploadStatus_SelectedIndexChanged
        ' disables the download combo.
        If cboUploadStatus.Text = "COMPLETED" Then
            If cboDownloadStatus.SelectedValue <> -9999 Then
                If strSQL(cboDownloadStatus.SelectedItem) = strSQL("YES") Then
                    strCondDivSubj = strCondDivSubj & " And USAUploadMarkEntryeSSOnline.DownloadStatus= " & strSQL("Y")
                Else
                    strCondDivSubj = strCondDivSubj & " And USAUploadMarkEntryeSSOnline.DownloadStatus= " & strSQL("N")
                End If

            End If
        End If

        ' First query: uploads whose SubSubjectId is null, with names and order columns for
        ' course, division, term, trial, tool and option subject. The RIGHT and LEFT joins keep an
        ' upload even when its trial, tool, term or option subject has no match. SubSubjectId and
        ' SubSubject come back as blank strings so the columns line up with the rows appended from
        ' the second query.
        strQry = "SELECT USAUploadMarkEntryeSSOnline.UploadId, USAUploadMarkEntryeSSOnline.StaffId, USAUploadMarkEntryeSSOnline.DivisionId, USAUploadMarkEntryeSSOnline.CourseSubjectId, USAUploadMarkEntryeSSOnline.OptionSubjectId AS SubjectId, 
                  USAUploadMarkEntryeSSOnline.TermId, USAUploadMarkEntryeSSOnline.TrialId, USAUploadMarkEntryeSSOnline.UploadStatus, USAUploadMarkEntryeSSOnline.ToolId, '' AS SubSubjectId, '' AS SubSubject, USACourseSubject.SlOrder AS SubOrder, USASubjectMaster.SubjectName, USASubjectMaster_1.SubjectName AS OptSub, Courses.Description AS Course, Courses.CourseOrder, 
                  Divisions.Description AS DivName, Divisions.SlOrder AS DivOrder, USATermMaster.TermName, USATermMaster.TermOrder, USAToolMaster.ToolName, USATrialMaster.TrialName, USAUploadMarkEntryeSSOnline.DownloadStatus
                  FROM USATrialMaster 
                  RIGHT JOIN (USAToolMaster RIGHT JOIN (USATermMaster RIGHT JOIN (USASubjectMaster INNER JOIN (((Courses INNER JOIN ((USAUploadMarkEntryeSSOnline INNER JOIN Divisions ON USAUploadMarkEntryeSSOnline.DivisionId = Divisions.DivisionID) 
                  LEFT JOIN USASubjectMaster AS USASubjectMaster_1 ON USAUploadMarkEntryeSSOnline.OptionSubjectId = USASubjectMaster_1.SubjectId) ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON (USACourseSubject.CourseSubjectId = USAUploadMarkEntryeSSOnline.CourseSubjectId) AND (USACoursePart.CoursePartId = USACourseSubject.CoursePartId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USAUploadMarkEntryeSSOnline.TermId) ON USAToolMaster.ToolId = USAUploadMarkEntryeSSOnline.ToolId) ON USATrialMaster.TrialId = USAUploadMarkEntryeSSOnline.TrialId  
                  WHERE USAUploadMarkEntryeSSOnline.SubSubjectId Is Null " & strCondDivSubj

        dtbDivSubj = getDataTable(strQry, conSchool, Nothing)

        ' Copy takes both schema and rows, so dtbDivSubj can be emptied and refilled below while
        ' keeping its columns.
        If dtbDivSubj.Rows.Count <> 0 Then
            Dim userId As Integer = 0
            dtbMain = dtbDivSubj.Copy()
            dtbDivSubj.Rows.Clear()

            ' Keeps the first row of each run of rows that share an UploadId; only adjacent
            ' repeats are dropped. Example: UploadIds 5, 5, 9 leave rows 5 and 9.
            For intDiv = 0 To dtbMain.Rows.Count - 1
                If Convert.ToInt32(dtbMain.Rows(intDiv)("UploadId")) <> userId Then
                    dtbDivSubj.ImportRow(dtbMain.Rows(intDiv))
                    userId = dtbMain.Rows(intDiv)("UploadId")
                End If
            Next
        End If

        ' The second condition string mirrors the first, term for term, for the sub-subject query;
        ' the download filter again applies only when the upload status is COMPLETED.
        If cboSubject.Tag <> Nothing Then
            strCondDivSubSubj = strCondDivSubSubj & " And ((USAUploadMarkEntryeSSOnline.CourseSubjectId) In (" & cboSubject.Tag & "))"
        End If
        If cboTerm.Tag <> Nothing Then
            strCondDivSubSubj = strCondDivSubSubj & " And ((USAUploadMarkEntryeSSOnline.TermId) In (" & cboTerm.Tag & "))"
        End If
        If cboDivision.Tag <> Nothing Then
            strCondDivSubSubj = strCondDivSubSubj & " And ((USAUploadMarkEntryeSSOnline.DivisionId) In (" & cboDivision.Tag & "))"
        End If
        If cboTrial.Tag <> Nothing Then
            strCondDivSubSubj = strCondDivSubSubj & " And ((USAUploadMarkEntryeSSOnline.TrialId) In (" & cboTrial.Tag & "))"
        End If
        If cboUser.SelectedValue <> -9999 Then
            strCondDivSubSubj = strCondDivSubSubj & " And USAUploadMarkEntryeSSOnline.StaffId = " & cboUser.SelectedValue
        End If
        If cboUploadStatus.SelectedValue <> -9999 Then
            strCondDivSubSubj = strCondDivSubSubj & " And USAUploadMarkEntryeSSOnline.UploadStatus= " & strSQL(cboUploadStatus.Text)
        End If
        If cboDownloadStatus.SelectedValue <> -9999 Then
            If cboUploadStatus.Text = "COMPLETED" Then
                If strSQL(cboDownloadStatus.SelectedItem) = strSQL("YES") Then
                    strCondDivSubSubj = strCondDivSubSubj & " And USAUploadMarkEntryeSSOnline.DownloadStatus= " & strSQL("Y")
                Else
                    strCondDivSubSubj = strCondDivSubSubj & " And USAUploadMarkEntryeSSOnline.DownloadStatus= " & strSQL("N")

                End If
            End If
        End If

        ' Second query: uploads that have a SubSubjectId, kept only when a USAUserPowerSubSubject
        ' row matches their division, course subject and sub-subject. DISTINCT removes the repeats
        ' the joins can produce, and the sub-subject's name and id come from the aliased
        ' USASubjectMaster_1.
        strQry = "SELECT DISTINCT USAUploadMarkEntryeSSOnline.UploadId, USAUploadMarkEntryeSSOnline.StaffId, Divisions.DivisionID, USACourseSubject.CourseSubjectId, USACourseSubject.SubjectId, USAUploadMarkEntryeSSOnline.TermId, USAUploadMarkEntryeSSOnline.TrialId, USAUploadMarkEntryeSSOnline.UploadStatus, 
                USAUploadMarkEntryeSSOnline.ToolId, USASubjectMaster_1.SubjectId AS SubSubjectId, USACourseSubject.SlOrder AS SubOrder, USASubjectMaster.SubjectName, 
                USASubjectMaster_1.SubjectName AS SubSubject, Courses.Description AS Course, Courses.CourseOrder, Divisions.Description AS DivName, Divisions.SlOrder AS DivOrder, USATermMaster.TermName, USATermMaster.TermOrder, USAToolMaster.ToolName, USATrialMaster.TrialName, USAUploadMarkEntryeSSOnline.DownloadStatus
                FROM USASubjectMaster AS USASubjectMaster_1 INNER JOIN (USATrialMaster RIGHT JOIN (USAToolMaster RIGHT JOIN (USATermMaster RIGHT JOIN (USASubjectMaster INNER JOIN (((Courses INNER JOIN ((USAUploadMarkEntryeSSOnline INNER JOIN Divisions ON USAUploadMarkEntryeSSOnline.DivisionId = Divisions.DivisionID) 
                INNER JOIN USAUserPowerSubSubject ON (USAUploadMarkEntryeSSOnline.DivisionId = USAUserPowerSubSubject.DivisionId) AND (USAUploadMarkEntryeSSOnline.SubSubjectId = USAUserPowerSubSubject.SubjectId) AND (USAUploadMarkEntryeSSOnline.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId)) ON (Courses.CourseId = Divisions.CourseId) 
                AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON (USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId) AND (USACourseSubject.CourseSubjectId = USAUploadMarkEntryeSSOnline.CourseSubjectId) AND 
                (USACoursePart.CoursePartId = USACourseSubject.CoursePartId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USAUploadMarkEntryeSSOnline.TermId) ON USAToolMaster.ToolId = USAUploadMarkEntryeSSOnline.ToolId) ON USATrialMaster.TrialId = USAUploadMarkEntryeSSOnline.TrialId) ON USASubjectMaster_1.SubjectId = USAUploadMarkEntryeSSOnline.SubSubjectId
                WHERE     (USAUploadMarkEntryeSSOnline.SubSubjectId IS NOT NULL) " & strCondDivSubSubj
        dtbSubject = getDataTable(strQry, conSchool, Nothing)

        ' Appends each sub-subject row by position, so the 23 values must follow the column order
        ' of the first query; SubjectId and OptSub are left as DBNull.
        If dtbSubject.Rows.Count > 0 Then
            For Ro = 0 To dtbSubject.Rows.Count - 1
                dtbDivSubj.Rows.Add(dtbSubject.Rows(Ro)("UploadId"), dtbSubject.Rows(Ro)("StaffId"), dtbSubject.Rows(Ro)("DivisionId"), dtbSubject.Rows(Ro)("CourseSubjectId"), DBNull.Value, dtbSubject.Rows(Ro)("TermId"), dtbSubject.Rows(Ro)("TrialId"), dtbSubject.Rows(Ro)("UploadStatus"), dtbSubject.Rows(Ro)("ToolId"), dtbSubject.Rows(Ro)("SubSubjectId"), dtbSubject.Rows(Ro)("SubSubject"), dtbSubject.Rows(Ro)("SubOrder"), dtbSubject.Rows(Ro)("SubjectName"), DBNull.Value, dtbSubject.Rows(Ro)("Course"), dtbSubject.Rows(Ro)("CourseOrder"), dtbSubject.Rows(Ro)("DivName"), dtbSubject.Rows(Ro)("DivOrder"), dtbSubject.Rows(Ro)("TermName"), dtbSubject.Rows(Ro)("TermOrder"), dtbSubject.Rows(Ro)("ToolName"), dtbSubject.Rows(Ro)("TrialName"), dtbSubject.Rows(Ro)("DownloadStatus"))

            Next
        End If
        ' Columns.Add with only a name creates String columns; these four are filled after both
        ' queries have been merged.
        dtbDivSubj.Columns.Add("UserName")
        dtbDivSubj.Columns.Add("TrialOrder")
        dtbDivSubj.Columns.Add("SubSubjectOrder")
        dtbDivSubj.Columns.Add("ToolOrder")

        ' Third filter set, for the staff and sub-subject query below: division, subject, staff
        ' and upload status, with no term or trial terms. Here the download filter applies
        ' whenever the upload status is not QUEUED.
        If cboDivision.Tag <> Nothing Then
            strUser = strUser & " AND  USAUserPowerSubSubject.DivisionId In (" & cboDivision.Tag & ") "
        End If
        If cboSubject.Tag <> Nothing Then
            strUser = strUser & " And  USACourseSubject.CourseSubjectId  In (" & cboSubject.Tag & ") "
        End If
        If cboUser.SelectedValue <> -9999 Then
            strUser = strUser & " And  USAUploadMarkEntryeSSOnline.StaffId= " & cboUser.SelectedValue
        End If
        If cboUploadStatus.SelectedValue <> -9999 Then
            strUser = strUser & " And USAUploadMarkEntryeSSOnline.UploadStatus= " & strSQL(cboUploadStatus.Text)
        End If

        If cboDownloadStatus.SelectedValue <> -9999 Then
            If cboUploadStatus.Text <> "QUEUED" Then
                If strSQL(cboDownloadStatus.SelectedItem) = strSQL("YES") Then
                    strUser = strUser & " And USAUploadMarkEntryeSSOnline.DownloadStatus= " & strSQL("Y")
                Else
                    strUser = strUser & " And USAUploadMarkEntryeSSOnline.DownloadStatus= " & strSQL("N")
                End If
            End If
        End If
        ' Lists, for each staff member and division, the course subjects and the sub-subjects from
        ' USAUserPowerSubSubject, ordered by course, division and subject order.
        strQry = "SELECT DISTINCT USAUploadMarkEntryeSSOnline.StaffId,
                      Divisions.DivisionID, Divisions.CourseID, Divisions.Description AS Divisions, USACoursePart.PartId, USAPartMaster.PartName AS Parts, 
                      USASubjectMaster.SubjectName, USACourseSubject.SubjectId, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder, USASubjectMaster.SubjectStatus, 
                      Divisions.SlOrder AS DivOrder, Courses.CourseOrder, USASubjectMaster_1.SubjectName AS SubSubject, USASubjectMaster_1.SubjectId AS SubSubjectId
                  FROM USASubjectMaster AS USASubjectMaster_1 RIGHT JOIN (USAPartMaster INNER JOIN ((((Courses RIGHT JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                  INNER JOIN (USAUploadMarkEntryeSSOnline INNER JOIN Divisions ON USAUploadMarkEntryeSSOnline.DivisionId = Divisions.DivisionID) ON USACourseSubject.CourseSubjectId = USAUploadMarkEntryeSSOnline.CourseSubjectId) INNER JOIN USAUserPowerSubSubject ON (USAUserPowerSubSubject.DivisionId = Divisions.DivisionID) AND (USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId)) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster_1.SubjectId = USAUserPowerSubSubject.SubjectId
                        WHERE (" & strUser & ")
                        ORDER BY Courses.CourseOrder, Divisions.SlOrder, Divisions.Description, USACourseSubject.SlOrder"

        dtbDivSubSubj = getDataTable(strQry, conSchool, Nothing)

        If dtbDivSubSubj.Rows.Count > 0 Then
            For Pass = 0 To dtbItem.Rows.Count - 1
                If Not IsDBNull(dtbItem.Rows(Pass)("SubSubjectId")) Then
                    If uNullStr(dtbItem.Rows(Pass)("SubSubjectId")) <> "" Then
                        If dtbDivSubSubj.Select("StaffId = " & dtbItem.Rows(Pass)("StaffId") & " And DivisionId = " & dtbItem.Rows(Pass)("DivisionId") & " And CourseSubjectId = " & dtbItem.Rows(Pass)("CourseSubjectId") & " And SubSubjectId = " & dtbItem.Rows(Pass)("SubSubjectId")).Count <> 0 Then
                            dtbDivSubj.ImportRow(dtbItem.Rows(Pass))
                        End If
                    End If
                End If
            Next
        End If

        ' Walks the merged rows once to count tool, option-subject and sub-subject rows for the
        ' report flags, and to look up each row's staff name.
        If dtbDivSubj.Rows.Count <> 0 Then
            For Passi = 0 To dtbDivSubj.Rows.Count - 1
                If Not IsDBNull(dtbDivSubj.Rows(Passi)("ToolId")) Then
                    intTool += 1
                End If
                If Not IsDBNull(dtbDivSubj.Rows(Passi)("OptSub")) Then
                    intOptionSub += 1
                End If
                ' Rows from the first query hold a blank SubSubjectId and rows from the second
                ' hold a real id, so both the null test and the blank test are needed to count
                ' only sub-subject rows.
                If Not IsDBNull(dtbDivSubj.Rows(Passi)("SubSubjectId")) Then
                    If uNullStr(dtbDivSubj.Rows(Passi)("SubSubjectId")) <> "" Then
                        intSubjSubj += 1
                    End If
                End If

                ' One name query runs per row, keyed on that row's StaffId; the first Staffs.Name
                ' returned becomes UserName, and the cell stays DBNull when none is found.
                intUser = dtbDivSubj.Rows(Passi)("StaffId")
                strUser = "USAUploadMarkEntryeSSOnline.StaffId= " & intUser
                strQry = "SELECT DISTINCT Staffs.Name FROM  Staffs INNER JOIN
                      USAUploadMarkEntryeSSOnline ON Staffs.StaffID = USAUploadMarkEntryeSSOnline.StaffId  where " & strUser

                dtbUser = getDataTable(strQry, conSchool, Nothing)

                If dtbUser.Rows.Count <> 0 Then
                    dtbDivSubj.Rows(Passi)("UserName") = dtbUser.Rows(0)(0)
                End If
            Next
            ' Loads every course subject, term and trial combination with its TrialOrder and,
            ' through the LEFT JOIN, any tools with their ToolOrder; dtbUser is reused here and
            ' again for sub-subject orders.
            strQry = "SELECT USACourseSubject.CourseSubjectId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.TrialOrder, USACourseSubjectTrialTool.ToolId, USACourseSubjectTrialTool.ToolOrder
                            FROM ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial 
                            ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) LEFT JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId"
            dtbUser = getDataTable(strQry, conSchool, Nothing)
            If dtbUser.Rows.Count <> 0 Then
                For Passi = 0 To dtbDivSubj.Rows.Count - 1
                    ' A row without a tool matches on course subject, term and trial only and
                    ' takes the first TrialOrder; a row with a tool also matches ToolId and takes
                    ' both orders. A row with no match keeps empty order cells.
                    If IsDBNull(dtbDivSubj.Rows(Passi)("ToolId")) Then
                        Dim trialRows As DataRow() = dtbUser.Select("CourseSubjectId = " & dtbDivSubj.Rows(Passi)("CourseSubjectId") & " And TermId = " & dtbDivSubj.Rows(Passi)("TermId") & " And TrialId = " & dtbDivSubj.Rows(Passi)("TrialId"))
                        If trialRows.Count > 0 Then
                            dtbDivSubj.Rows(Passi)("TrialOrder") = trialRows(0)("TrialOrder")
                        End If
                    Else
                        ' Example: CourseSubjectId 14, TermId 2, TrialId 3 and ToolId 6 build the
                        ' filter "CourseSubjectId = 14 And TermId = 2 And TrialId = 3 And ToolId =
                        ' 6".
                        Dim toolRows As DataRow() = dtbUser.Select("CourseSubjectId = " & dtbDivSubj.Rows(Passi)("CourseSubjectId") & " And TermId = " & dtbDivSubj.Rows(Passi)("TermId") & " And TrialId = " & dtbDivSubj.Rows(Passi)("TrialId") & " And ToolId = " & dtbDivSubj.Rows(Passi)("ToolId"))
                        If toolRows.Count > 0 Then
                            dtbDivSubj.Rows(Passi)("TrialOrder") = toolRows(0)("TrialOrder")
                            dtbDivSubj.Rows(Passi)("ToolOrder") = toolRows(0)("ToolOrder")
                        End If
                    End If
                Next
            End If

            ' Sub-subject order for each course subject; the lookup below ignores term and trial,
            ' so the SubSubjectOrder of the first matching row is used.
            strQry = "SELECT USACourseSubject.CourseSubjectId, USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.SubjectId as SubSubjectId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubSubjectTrial.SubSubjectOrder
                        FROM (USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial 
                        INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId"
            dtbUser = getDataTable(strQry, conSchool, Nothing)

            If dtbUser.Rows.Count <> 0 Then
                For Ro = 0 To dtbDivSubj.Rows.Count - 1
                    If Not IsDBNull(dtbDivSubj.Rows(Ro)("SubSubjectId")) Then
                        If uNullStr(dtbDivSubj.Rows(Ro)("SubSubjectId")) <> "" Then
                            Dim dtbRow As DataRow() = (dtbUser.Select("CourseSubjectId = " & dtbDivSubj.Rows(Ro)("CourseSubjectId") & " And SubSubjectId = " & dtbDivSubj.Rows(Ro)("SubSubjectId")))
                            If dtbRow.Count > 0 Then
                                dtbDivSubj.Rows(Ro)("SubSubjectOrder") = dtbRow(0)("SubSubjectOrder")
                            End If
                        End If
                    End If
                Next
            End If
            ' The report's row order: staff name first, then course, division, term, trial,
            ' subject, sub-subject, option subject and tool, each by its order column and then by
            ' its name. ToTable turns the sorted view into a new table.
            dtbDivSubj.DefaultView.Sort = "UserName ASC,CourseOrder ASC,DivOrder ASC,DivName ASC,TermOrder ASC,TermName ASC,TrialOrder ASC,TrialName ASC,SubOrder ASC,SubjectName ASC,SubSubjectOrder ASC,SubSubject ASC,OptSub ASC,ToolOrder ASC,ToolName ASC"
            dtbDivSubj = dtbDivSubj.DefaultView.ToTable()
            ' SlNo numbers each staff member once: consecutive rows with the same UserName and
            ' StaffId share a number. Example: rows (A,5), (A,5), (B,8) get 1, 1, 2. A row with no
            ' UserName gets 1 and sets the counter back to 1.
            dtbDivSubj.Columns.Add("SlNo")
            If dtbDivSubj.Rows.Count > 0 Then
                Dim Slids As Integer = 0
                Dim staffId As Integer = 0
                Dim uName As String = ""
                For Rows As Integer = 0 To dtbDivSubj.Rows.Count - 1
                    If Not IsDBNull(dtbDivSubj.Rows(Rows)("UserName")) Then
                        If uName = dtbDivSubj.Rows(Rows)("UserName") And staffId = dtbDivSubj.Rows(Rows)("StaffId") Then
                            uName = dtbDivSubj.Rows(Rows)("UserName")
                            staffId = dtbDivSubj.Rows(Rows)("StaffId")
                            dtbDivSubj.Rows(Rows)("SlNo") = Slids
                        Else
                            staffId = dtbDivSubj.Rows(Rows)("StaffId")
                            uName = dtbDivSubj.Rows(Rows)("UserName")
                            dtbDivSubj.Rows(Rows)("SlNo") = Slids + 1
                            Slids = Slids + 1
                        End If
                    Else
                        dtbDivSubj.Rows(Rows)("SlNo") = 1
                        Slids = 1
                    End If
                Next
            End If

            ' StrTable chooses the report layout: 1 when both option subjects and sub-subjects
            ' occur, 2 when only option subjects occur, and 3 otherwise. Example: 4 option-subject
            ' rows with 0 sub-subject rows give 2, while 0 with 3 give 3.
            If intOptionSub > 0 And intSubjSubj > 0 Then
                hsParam.Add("StrTable", 1)
            ElseIf intOptionSub > 0 And intSubjSubj = 0 Then
                hsParam.Add("StrTable", 2)
            Else
                hsParam.Add("StrTable", 3)
            End If
            ' These 0/1 flags tell the report whether any row carries an option subject, a
            ' sub-subject or a tool, using the counts from the loop above.
            If intOptionSub > 0 Then
                hsParam.Add("StrOptSub", 1)
            Else
                hsParam.Add("StrOptSub", 0)
            End If
            If intSubjSubj > 0 Then
                hsParam.Add("StrSubSubject", 1)
            Else
                hsParam.Add("StrSubSubject", 0)
            End If
            If intTool > 0 Then
                hsParam.Add("StrTool", 1)
            Else
                hsParam.Add("StrTool", 0)
            End If

            ' Header texts: the school name and place come from the gSchool* globals, and course,
            ' division and term from the text each combo displays, which can be "All" or
            ' "(Custom...)".
            hsParam.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            hsParam.Add("StrPlace", gSchoolPlace)
            hsParam.Add("StrCourse", cboCourse.Text)
            hsParam.Add("StrDivision", cboDivision.Text)
            hsParam.Add("StrTerm", cboTerm.Text)


            ' ViewRpt gets the finished table under the dataset name dsUploadReport, the report
            ' file rdlcUploadReport.rdlc and the parameter table.
            ViewRpt(rvUploadRpt, dtbDivSubj, "dsUploadReport", "rdlcUploadReport.rdlc", hsParam)
            rvUploadRpt.Visible = True
        Else
            rvUploadRpt.Visible = False
            uMsgE("No Data For Specified Condition")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds cboCourse.Tag, the id list that every query uses. All joins the Id of each item
    ''' from index 1 on with ", "; Custom copies customCourseId; any other value uses the selected
    ''' id alone. Example: with All chosen and items 1 to 3 holding Ids 4, 7 and 9, the Tag becomes
    ''' "4, 7, 9". Each item is read as a DataRowView with an Id column.
    ''' </summary>
    Private Sub getCourseId()
        cboCourse.Tag = ""
        If cboCourse.SelectedValue = -9999 Then
            Dim dtvRow As DataRowView
            For intCnt = 1 To cboCourse.Items.Count - 1
                If intCnt = 1 Then
                    dtvRow = cboCourse.Items(intCnt)
                    cboCourse.Tag = dtvRow.Item("Id").ToString
                Else
                    dtvRow = cboCourse.Items(intCnt)
                    cboCourse.Tag += ", " & dtvRow.Item("Id").ToString
                End If
            Next intCnt
        ElseIf cboCourse.SelectedValue = -9998 Then
            cboCourse.Tag = customCourseId
        Else
            cboCourse.Tag = cboCourse.SelectedValue
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as getCourseId, for divisions; with Custom it takes customDivId, which the last
    ''' OK on the panel saved.
    ''' </summary>
    Private Sub getDivisionId()
        cboDivision.Tag = ""
        If cboDivision.SelectedValue = -9999 Then
            Dim dtvRow As DataRowView
            For intCnt = 1 To cboDivision.Items.Count - 1
                If intCnt = 1 Then
                    dtvRow = cboDivision.Items(intCnt)
                    cboDivision.Tag = dtvRow.Item("Id").ToString
                Else
                    dtvRow = cboDivision.Items(intCnt)
                    cboDivision.Tag += ", " & dtvRow.Item("Id").ToString
                End If
            Next intCnt
        ElseIf cboDivision.SelectedValue = -9998 Then
            cboDivision.Tag = customDivId
        Else
            cboDivision.Tag = cboDivision.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for terms; with Custom it takes customTermId.
    ''' </summary>
    Private Sub getTermId()
        cboTerm.Tag = ""
        If cboTerm.SelectedValue = -9999 Then
            Dim dtvRow As DataRowView
            For intCnt = 1 To cboTerm.Items.Count - 1
                If intCnt = 1 Then
                    dtvRow = cboTerm.Items(intCnt)
                    cboTerm.Tag = dtvRow.Item("Id").ToString
                Else
                    dtvRow = cboTerm.Items(intCnt)
                    cboTerm.Tag += ", " & dtvRow.Item("Id").ToString
                End If
            Next intCnt
        ElseIf cboTerm.SelectedValue = -9998 Then
            cboTerm.Tag = customTermId
        Else

            cboTerm.Tag = cboTerm.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for subjects; with Custom it takes customSubjectId.
    ''' </summary>
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then
            Dim dtvRow As DataRowView
            For intCnt = 1 To cboSubject.Items.Count - 1
                If intCnt = 1 Then
                    dtvRow = cboSubject.Items(intCnt)
                    cboSubject.Tag = dtvRow.Item("Id").ToString
                Else
                    dtvRow = cboSubject.Items(intCnt)
                    cboSubject.Tag += ", " & dtvRow.Item("Id").ToString
                End If
            Next intCnt
        ElseIf cboSubject.SelectedValue = -9998 Then
            cboSubject.Tag = customSubjectId
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for trials; with Custom it takes customTrialId. viewReport and fillUser's
    ''' callers depend on it for the trial filter.
    ''' </summary>
    Private Sub getTrialId()
        cboTrial.Tag = ""
        If cboTrial.SelectedValue = -9999 Then
            Dim dtvRow As DataRowView
            For intCnt = 1 To cboTrial.Items.Count - 1
                If intCnt = 1 Then
                    dtvRow = cboTrial.Items(intCnt)
                    cboTrial.Tag = dtvRow.Item("Id").ToString
                Else
                    dtvRow = cboTrial.Items(intCnt)
                    cboTrial.Tag += ", " & dtvRow.Item("Id").ToString
                End If
            Next intCnt
        ElseIf cboTrial.SelectedValue = -9998 Then
            cboTrial.Tag = customTrialId
        Else
            cboTrial.Tag = cboTrial.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Clears strarray, copies the Id of each ticked lstCustom row into it in list order, and
    ''' leaves the count in index. The Id is in SubItems(1) because listCheck stores it in the
    ''' hidden zero-width column; the text becomes an Integer on assignment.
    ''' </summary>
    Private Sub customOKk()
        Array.Clear(strarray, 0, strarray.Length)
        index = 0
        For intcnt = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(intcnt).Checked Then
                strarray(index) = lstCustom.Items(intcnt).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resets dsCustom and adds the table that contentDelete, customAdd, listCheck and
    ''' btnCustomCancel_Click all reach as Tables(0). Each call adds another table, and it is called
    ''' only from init.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")

    End Sub
    ''' <summary>
    ''' Removes every saved custom pick stored under Name: Delete marks the rows and AcceptChanges
    ''' commits the removal. An empty table is left untouched.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For intcnt = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(intcnt)("Name") = Name Then
                    dsCustom.Tables(0).Rows(intcnt).Delete()

                End If
            Next
            dsCustom.AcceptChanges()

        End If
    End Sub
    ''' <summary>
    ''' Joins the first index entries of value with commas into the custom id field for the level in
    ''' cmbString, e.g. 12, 15, 20 give "12,15,20". It then appends a dsCustom row holding Name, the
    ''' condition Name &amp; " IN(12,15,20) " and that id list. The branch follows cmbString, not
    ''' Name, so callers pass matching values.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        Dim strCondition As String
        Dim intvalue As Integer

        dsCustom.AcceptChanges()

        If cmbString = clscustomarray.Course Then
            For intcnt = 0 To index - 1
                If intcnt = 0 Then
                    customCourseId = value(intcnt)
                Else
                    customCourseId = customCourseId & "," & value(intcnt)
                End If
            Next
            strCondition = Name & " IN(" & customCourseId & ") "
        ElseIf cmbString = clscustomarray.Division Then
            For intcnt = 0 To index - 1
                If intcnt = 0 Then
                    customDivId = value(intcnt)
                Else
                    customDivId = customDivId & "," & value(intcnt)
                End If
            Next
            strCondition = Name & " IN(" & customDivId & ") "
        ElseIf cmbString = clscustomarray.Term Then
            For intcnt = 0 To index - 1
                If intcnt = 0 Then
                    customTermId = value(intcnt)
                Else
                    customTermId = customTermId & "," & value(intcnt)
                End If
            Next
            strCondition = Name & " IN(" & customTermId & ") "
        ElseIf cmbString = clscustomarray.Subject Then
            For intcnt = 0 To index - 1
                If intcnt = 0 Then
                    customSubjectId = value(intcnt)
                Else
                    customSubjectId = customSubjectId & "," & value(intcnt)
                End If
            Next
            strCondition = Name & " IN(" & customSubjectId & ") "
        ElseIf cmbString = clscustomarray.Trial Then
            For intcnt = 0 To index - 1
                If intcnt = 0 Then
                    customTrialId = value(intcnt)
                Else
                    customTrialId = customTrialId & "," & value(intcnt)
                End If
            Next
            strCondition = Name & " IN(" & customTrialId & ") "
        End If
        ' intvalue is the row count before Rows.Add, which is the index of the new row.
        intvalue = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(intvalue)("Name") = Name
        dsCustom.Tables(0).Rows(intvalue)("Condition") = strCondition
        If cmbString = clscustomarray.Course Then
            dsCustom.Tables(0).Rows(intvalue)("Id") = customCourseId
        ElseIf cmbString = clscustomarray.Division Then
            dsCustom.Tables(0).Rows(intvalue)("Id") = customDivId
        ElseIf cmbString = clscustomarray.Term Then
            dsCustom.Tables(0).Rows(intvalue)("Id") = customTermId
        ElseIf cmbString = clscustomarray.Subject Then
            dsCustom.Tables(0).Rows(intvalue)("Id") = customSubjectId
        ElseIf cmbString = clscustomarray.Trial Then
            dsCustom.Tables(0).Rows(intvalue)("Id") = customTrialId
        End If


    End Sub
    ''' <summary>
    ''' Fills lstCustom with the combo's items from index 2 on, skipping All and (Custom...); each
    ''' row holds an empty checkbox cell, the hidden Id and the name. It then re-ticks the rows
    ''' whose Id is in the saved dsCustom row for Name, so reopening the panel shows the previous
    ''' pick.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        ' Clearing the old ids first stops the pick of another level from re-ticking rows when
        ' this level has no saved row.
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        Dim intcnt As Integer
        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            For intcnt = 2 To cbo.Items.Count - 1
                Dim itemm As New ListViewItem
                itemm.SubItems.Add(cbo.Items(intcnt)(0))
                itemm.SubItems.Add(cbo.Items(intcnt)(1))
                lstCustom.Items.Add(itemm)
            Next
        ElseIf cbo.Name = cboDivision.Name Then
            For intcnt = 2 To cbo.Items.Count - 1
                Dim itemm As New ListViewItem
                itemm.SubItems.Add(cbo.Items(intcnt)(0))
                itemm.SubItems.Add(cbo.Items(intcnt)(1))
                lstCustom.Items.Add(itemm)
            Next
        ElseIf cbo.Name = cboTerm.Name Then
            For intcnt = 2 To cbo.Items.Count - 1
                Dim itemm As New ListViewItem
                itemm.SubItems.Add(cbo.Items(intcnt)(0))
                itemm.SubItems.Add(cbo.Items(intcnt)(1))
                lstCustom.Items.Add(itemm)
            Next
        ElseIf cbo.Name = cboSubject.Name Then
            For intcnt = 2 To cbo.Items.Count - 1
                Dim itemm As New ListViewItem
                itemm.SubItems.Add(cbo.Items(intcnt)(0))
                itemm.SubItems.Add(cbo.Items(intcnt)(1))
                lstCustom.Items.Add(itemm)
            Next
        ElseIf cbo.Name = cboTrial.Name Then
            For intcnt = 2 To cbo.Items.Count - 1
                Dim itemm As New ListViewItem
                itemm.SubItems.Add(cbo.Items(intcnt)(0))
                itemm.SubItems.Add(cbo.Items(intcnt)(1))
                lstCustom.Items.Add(itemm)
            Next

        End If


        ' If several rows share Name, the last one wins.
        For intcnt = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(intcnt)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(intcnt)("Id"), ",")

            End If
        Next


        If Not IsNothing(arrayId) Then
            For p = 0 To arrayId.Length - 1
                For intlst = 0 To lstCustom.Items.Count - 1
                    ' Matching is by text: customAdd joins ids with "," and no spaces, which Split
                    ' on "," reverses, so each piece compares equal to the Id text in the list.
                    If arrayId(p) = lstCustom.Items(intlst).SubItems(1).Text Then
                        lstCustom.Items(intlst).Checked = True
                    End If
                Next
            Next

        End If
    End Sub
    ''' <summary>
    ''' Opens the custom panel under the combo and disables every other filter and View, so the
    ''' panel has to be closed through OK or Cancel before anything else changes. The branch tests
    ''' ctrl, which each caller sets beforehand; cbo only positions the panel.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)

        PnlCustom.Visible = True
        chkCustomSelectAll.Visible = True
        If ctrl.Name = "cboCourse" Then
            uEnableControls(False, cboDivision, cboSubject, cboTerm, cboTrial, cboUser, btnView)
        ElseIf ctrl.Name = "cboDivision" Then
            uEnableControls(False, cboCourse, cboSubject, cboTerm, cboTrial, cboUser, btnView)
        ElseIf ctrl.Name = "cboTerm" Then
            uEnableControls(False, cboCourse, cboSubject, cboDivision, cboTrial, cboUser, btnView)
        ElseIf ctrl.Name = "cboSubject" Then
            uEnableControls(False, cboCourse, cboDivision, cboTerm, cboTrial, cboUser, btnView)
        ElseIf ctrl.Name = "cboTrial" Then
            uEnableControls(False, cboCourse, cboSubject, cboTerm, cboDivision, cboUser, btnView)
        End If

        PnlCustom.Focus()
        ' Adds GroupBox1's offset to the combo's own position so the panel appears directly below
        ' the combo.
        PnlCustom.Location = New Point(cbo.Left + GroupBox1.Left, cbo.Top + cbo.Height + GroupBox1.Top)
        PnlCustom.BringToFront()

    End Sub

    ''' <summary>
    ''' Three columns: a narrow checkbox column, a zero-width Id column that customOKk and listCheck
    ''' read through SubItems(1), and the visible name.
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
    ''' Runs init under a wait cursor; an exception restores the cursor and goes to errorTrap.
    ''' </summary>
    Private Sub frmOnlineMarkEntryUploadRpt_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Cursor = Cursors.WaitCursor
            init()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when cboCourse is the active control, so selection changes caused by rebinding
    ''' DataSource elsewhere do not start a cascade. -9998 opens the custom panel; any other value
    ''' drops saved picks for course and every later level and refills divisions, terms, subjects,
    ''' trials and users.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ctrl = cboCourse
                    If cboCourse.SelectedValue = -9998 Then

                        chkCustomSelectAll.Checked = False
                        listCheck(clscustomarray.Course, cboCourse)
                        showSelectCustom(cboCourse)
                        cmbString = clscustomarray.Course
                        cboCourse.Focus()
                    ElseIf cboCourse.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Course)
                        contentDelete(clscustomarray.Division)
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getCourseId()
                        fillDivision()
                        fillTerm()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboCourse.Focus()
                    Else
                        ' Picking a single course also closes any open panel and re-enables the
                        ' filters before running the same refill as All.
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Course)
                        contentDelete(clscustomarray.Division)
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getCourseId()
                        fillDivision()
                        fillTerm()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboCourse.Focus()
                    End If
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The same scheme one level down: course is left alone, while division and the later levels
    ''' are cleared and refilled.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    ctrl = cboDivision
                    If cboDivision.SelectedValue = -9998 Then

                        chkCustomSelectAll.Checked = False
                        listCheck(clscustomarray.Division, cboDivision)
                        showSelectCustom(cboDivision)
                        cmbString = clscustomarray.Division
                        cboDivision.Focus()
                    ElseIf cboDivision.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Division)
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getDivisionId()
                        fillTerm()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboDivision.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Division)
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getDivisionId()
                        fillTerm()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboDivision.Focus()
                    End If
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A term change clears saved picks for term, subject and trial and refills subjects, trials
    ''' and users; the course and division lists stay as they are.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    ctrl = cboTerm
                    If cboTerm.SelectedValue = -9998 Then

                        chkCustomSelectAll.Checked = False
                        listCheck(clscustomarray.Term, cboTerm)
                        showSelectCustom(cboTerm)
                        cmbString = clscustomarray.Term

                        cboTerm.Focus()
                    ElseIf cboTerm.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getTermId()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboTerm.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getTermId()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboTerm.Focus()
                    End If

                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A subject change clears saved picks for subject and trial and refills only trials and users.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    ctrl = cboSubject
                    If cboSubject.SelectedValue = -9998 Then

                        chkCustomSelectAll.Checked = False
                        listCheck(clscustomarray.Subject, cboSubject)
                        showSelectCustom(cboSubject)
                        cmbString = clscustomarray.Subject

                        cboSubject.Focus()
                    ElseIf cboSubject.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Trial)
                        getSubjectId()
                        fillTrial()
                        fillUser()
                        cboSubject.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Trial)
                        getSubjectId()
                        fillTrial()
                        fillUser()
                        cboSubject.Focus()
                    End If

                End If


            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Only the user list follows trial, so just the trial pick is cleared; all five getters run so
    ''' fillUser and later queries see current Tags.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    ctrl = cboTrial
                    If cboTrial.SelectedValue = -9998 Then

                        chkCustomSelectAll.Checked = False
                        listCheck(clscustomarray.Trial, cboTrial)
                        showSelectCustom(cboTrial)
                        cmbString = clscustomarray.Trial
                        cboTrial.Focus()
                    ElseIf cboTrial.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Trial)
                        getCourseId()
                        getDivisionId()
                        getTermId()
                        getSubjectId()
                        getTrialId()

                        fillUser()
                        cboTrial.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Trial)
                        getCourseId()
                        getDivisionId()
                        getTermId()
                        getSubjectId()
                        getTrialId()

                        fillUser()
                        cboTrial.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Any user change hides the report, so a view built for earlier filters does not stay on
    ''' screen.
    ''' </summary>
    Private Sub cboUser_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUser.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboUser" Then
                    rvUploadRpt.Visible = False
                    cboUser.Focus()
                End If
            End If

            rvUploadRpt.Visible = False

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds all five Tags from the current selections, because viewReport reads them without
    ''' refreshing.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try

            getCourseId()
            getDivisionId()
            getTermId()
            getSubjectId()
            getTrialId()


            viewReport()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Resets every filter and saved pick through refreshForm, under a wait cursor.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' KeyValue 13 is the Enter key; each Enter moves focus to the next filter in cascade order,
    ''' ending on btnView.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = 13 Then
            cboDivision.Focus()
        End If

    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = 13 Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = 13 Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = 13 Then
            cboTrial.Focus()
        End If
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = 13 Then
            cboUser.Focus()
        End If
    End Sub

    Private Sub cboUser_KeyDown(sender As Object, e As KeyEventArgs) Handles cboUser.KeyDown
        If e.KeyValue = 13 Then
            cboUploadStatus.Focus()
        End If
    End Sub

    Private Sub cboUploadStatus_KeyDown(sender As Object, e As KeyEventArgs) Handles cboUploadStatus.KeyDown
        If e.KeyValue = 13 Then
            cboDownloadStatus.Focus()
        End If
    End Sub

    Private Sub cboDownloadStatus_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDownloadStatus.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Ticks or unticks every list row to match the box, unless chkLod is 1, which means
    ''' lstCustom_ItemCheck changed the box itself; chkLod then goes back to 0.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try

            Dim intCnt As Integer
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked Then
                    For intCnt = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(intCnt).Checked = True
                    Next
                Else
                    For intCnt = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(intCnt).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the panel. With at least one row ticked, the saved picks for this level and the
    ''' levels after it are replaced, the Tag is rebuilt and later combos are refilled. With none
    ''' ticked, the combo falls back to All and the same levels are cleared and refilled. The panel
    ''' then closes and the other controls come back.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try

            customOKk()
            ' index is the count that customOKk just produced.
            If index > 0 Then
                If cmbString = clscustomarray.Division Then
                    contentDelete(clscustomarray.Division)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Division, strarray)

                    getDivisionId()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()

                ElseIf cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    contentDelete(clscustomarray.Division)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Course, strarray)

                    getCourseId()
                    fillDivision()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()

                ElseIf cmbString = clscustomarray.Trial Then
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Trial, strarray)
                    getTrialId()
                    fillUser()

                ElseIf cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Subject, strarray)
                    getSubjectId()
                    fillTrial()
                    fillUser()

                ElseIf cmbString = clscustomarray.Term Then
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Term, strarray)

                    getTermId()
                    fillSubject()
                    fillTrial()
                    fillUser()

                End If
            Else
                ' Setting SelectedValue in code fires the combo's handler, but that handler does
                ' nothing unless the combo is the active control.
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Division Then
                    contentDelete(clscustomarray.Division)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Trial)
                    getDivisionId()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    contentDelete(clscustomarray.Division)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Trial)
                    getCourseId()
                    fillDivision()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Trial Then
                    contentDelete(clscustomarray.Trial)
                    getTrialId()
                    fillUser()
                ElseIf cmbString = clscustomarray.Term Then
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Trial)
                    getTermId()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Trial)
                    getSubjectId()
                    fillTrial()
                    fillUser()

                End If
            End If

            ' With select-all ticked, the combo is put back on (Custom...) and its Tag and the
            ' later combos are refreshed again from the saved pick.
            If chkCustomSelectAll.Checked Then
                ctrl.SelectedValue = -9998

                If cmbString = clscustomarray.Course Then
                    fillDivision()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                    getCourseId()

                ElseIf cmbString = clscustomarray.Trial Then
                    getTrialId()
                    fillUser()
                ElseIf cmbString = clscustomarray.Division Then
                    getDivisionId()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Term Then
                    getTermId()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Subject Then
                    getSubjectId()
                    fillTrial()
                    fillUser()
                End If
            End If
            ctrl.Focus()
            PnlCustom.Visible = False
            ' Re-enables the controls that showSelectCustom disabled for this combo.
            If ctrl.Name = "cboCourse" Then
                uEnableControls(True, cboDivision, cboSubject, cboTerm, cboTrial, cboUser, btnView)
            ElseIf ctrl.Name = "cboDivision" Then
                uEnableControls(True, cboCourse, cboSubject, cboTrial, cboTerm, cboUser, btnView)
            ElseIf ctrl.Name = "cboTrial" Then
                uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTerm, cboUser, btnView)
            ElseIf ctrl.Name = "cboTerm" Then
                uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTrial, cboUser, btnView)
            ElseIf ctrl.Name = "cboSubject" Then
                uEnableControls(True, cboCourse, cboDivision, cboTrial, cboTerm, cboUser, btnView)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the panel without applying the ticks. If a pick was saved earlier for this level, the
    ''' combo and its Tag keep it; otherwise the combo returns to All. With no saved picks at all,
    ''' it returns to All straight away.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        PnlCustom.Visible = False
        uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTrial, cboTerm, cboUser, btnView)
        Dim intTest As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For intCnt = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(intCnt)(0) = cmbString Then
                    intTest = 1
                End If
            Next
        Else
            ctrl.SelectedValue = -9999
        End If
        ' intTest stays 0 when no saved row matches cmbString.
        If intTest = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Course Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Course)
                End If
            ElseIf cmbString = clscustomarray.Division Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Division)
                End If
            ElseIf cmbString = clscustomarray.Term Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Term)
                End If
            ElseIf cmbString = clscustomarray.Trial Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Trial)
                End If
            ElseIf cmbString = clscustomarray.Subject Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Subject)
                End If
            End If
            ctrl.SelectedValue = -9999
        End If
        chkCustomSelectAll.Checked = False
    End Sub

    ''' <summary>
    ''' Keeps the select-all box in step with the list. ItemCheck fires before the change takes
    ''' effect, so the changing row is judged by e.NewValue and the others by Checked. Any row left
    ''' unticked clears the box with chkLod set, so the box handler leaves the other rows alone; if
    ''' every row ends up ticked, the box is ticked.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            Dim intcnt As Integer
            For intcnt = 0 To lstCustom.Items.Count - 1
                If intcnt = e.Index Then
                    ' NewValue is a CheckState; Unchecked is 0, which equals False in this
                    ' comparison.
                    If e.NewValue = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    If Not lstCustom.Items(intcnt).Checked Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next
            ' Reached only when no row, including the one that is changing, will be unticked.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Only COMPLETED keeps the download combo enabled; for QUEUED and FAILED it is disabled, in
    ''' line with viewReport, whose main queries add the download filter only for COMPLETED. Any
    ''' change also hides the report.
    ''' </summary>
    Private Sub cboUploadStatus_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUploadStatus.SelectedIndexChanged
        Try


            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboUploadStatus" Then
                    rvUploadRpt.Visible = False
                    If cboUploadStatus.SelectedItem = "QUEUED" Or cboUploadStatus.SelectedItem = "FAILED" Then
                        uEnableControls(False, cboDownloadStatus)
                        cboDownloadStatus.SelectedItem = vbEmpty
                    Else
                        uEnableControls(True, cboDownloadStatus)
                    End If
                    cboUploadStatus.Focus()
                End If
            End If
            rvUploadRpt.Visible = False

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A change of download status hides the report until View is pressed again.
    ''' </summary>
    Private Sub cboDownloadStatus_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDownloadStatus.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDownloadStatus" Then
                    rvUploadRpt.Visible = False

                    cboDownloadStatus.Focus()
                End If
            End If

            rvUploadRpt.Visible = False

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
End Class
