' Maintains course-subject trial rows, each tying a course-subject-assessment link to a term, a
' trial, an order and a maximum mark, and adds, edits and deletes them in the school database. The
' section, course, part, subject, assessment, term and trial combos cascade: each refill reads the
' selection and the Tag of the combos above it. The course and subject combos also offer an entry
' that takes every listed id and a custom entry whose checked ids are kept in dsCustom. That lets
' one save write rows for many courses or subjects inside a single transaction. The grid lists
' saved rows, double-click or Enter loads one for editing, and refreshForm returns the form to new
' mode.
Imports System.Data.OleDb
Public Class frmCourseSubjectTrial
    Implements IObserver
    Private dt As DataTable
    ''' <summary>
    ''' Supplies the Course and Subject names under which custom selections are stored in dsCustom
    ''' and compared with cmbString.
    ''' </summary>
    Private clscustomarray As New clsCustomArray
    ''' <summary>
    ''' index holds how many ids customOKk copied into strarray. chkLod is set to 1 while
    ''' lstCustom_ItemCheck changes the select-all box, so that box's CheckedChanged handler leaves
    ''' the list items alone.
    ''' </summary>
    Dim load1, index, chkLod As Integer
    ''' <summary>
    ''' cmbString records which custom list, course or subject, the open panel serves.
    ''' customCourseId holds the comma-joined ids last built by customAdd, for either combo.
    ''' </summary>
    Dim cmbString, customCourseId, customPartId As String
    ''' <summary>
    ''' Checked ids from lstCustom, packed from slot 0. After customOKk only the first index slots
    ''' carry meaning.
    ''' </summary>
    Dim strarray(50) As Integer
    ''' <summary>
    ''' The combo whose custom entry opened pnlCustom. The course and subject change handlers set it
    ''' before showSelectCustom, because customEnableCtrls and the OK and Cancel buttons all read
    ''' it.
    ''' </summary>
    Dim ctrl As ComboBox
    ''' <summary>
    ''' Holds the single table created by customok, with Name, Condition and Id columns. Each row is
    ''' a stored custom selection whose Condition text fillPart and fillAssessment splice into WHERE
    ''' clauses.
    ''' </summary>
    Dim dsCustom As New DataSet
    ''' <summary>
    ''' Ids split from the stored custom row when the panel opens, used to re-check the matching
    ''' list items.
    ''' </summary>
    Dim arrayId As Array

    ' Const for grid
    Private Const cxCouseSubTrialId As Byte = 0
    ''' <summary>
    ''' Column indexes follow the order in which initGrid names the headers. The id columns get
    ''' width 0, so they stay hidden but still carry the values that loadCourseSubjectTrialList
    ''' reads back.
    ''' </summary>
    Private Const cxSectionId As Byte = 1
    Private Const cxCourseId As Byte = 2
    Private Const cxCourse As Byte = 3
    Private Const cxPartId As Byte = 4
    Private Const cxPartDetails As Byte = 5
    Private Const cxSubjectId As Byte = 6
    Private Const cxSubject As Byte = 7
    Private Const cxTermId As Byte = 8
    Private Const cxTerm As Byte = 9
    Private Const cxAssessment As Byte = 10
    Private Const cxTrialOrder As Byte = 11
    Private Const cxAssessmentId As Byte = 12
    Private Const cxTrialId As Byte = 13
    Private Const cxTrial As Byte = 14
    Private Const cxMaxMark As Byte = 15
    Private Const cxCourseSubjectId As Byte = 16

    ' Const Values
    Private Const cnstGridMinRows As Byte = 25

    ' Form level variables
    Private courseSubjectTrialId As Long
    ''' <summary>
    ''' True while an existing record is loaded. It changes how validation, save, the assessment
    ''' fill and the clearing of max mark behave.
    ''' </summary>
    Private editmode As Boolean
    Private cnstFormCaption As String = "Course Subject Assessment"
    ''' <summary>
    ''' Set to True only while update reloads the trial combo after an observer message.
    ''' </summary>
    Private ioTrial As Boolean = False
    ''' <summary>
    ''' Set as a side effect of isExistinFinalSettings, to the link id found for the current course,
    ''' part, subject and assessment.
    ''' </summary>
    Private courseSubjectAssessmentId As String
    ''' <summary>
    ''' Id of the grid row to highlight after a save. save sets it to the row written or the row
    ''' that conflicted, and saveRefresh passes it to getFocusonCourseSubjectAssessmentId.
    ''' </summary>
    Private SelectedCourseSubjectAssId As Integer
    ''' <summary>
    ''' Reread from the registry parameters on each refresh. When it is non-empty, loading and
    ''' saving check the upload table through existEssConnect.
    ''' </summary>
    Private strEssOnlineSchoolId As String = ""
    ''' <summary>
    ''' Set by save when it stops because a mark entry is already uploaded, telling btnSave_Click to
    ''' roll the transaction back instead of committing it.
    ''' </summary>
    Private saveAborted As Boolean = False

#Region "Form Functions"

    ' Function to initialize the form
    Private Sub init()
        ' Order matters here: the grid columns must exist before fillgrid runs, and customok must
        ' create the dsCustom table before refreshForm calls contentDelete on it.
        initForm()
        customok()
        listLoad()
        refreshForm()
    End Sub

    Private Sub initForm()
        'Show Form Icon
        showTitleIcon(Me)
        initGrid()
    End Sub

    ''' <summary>
    ''' The zero-width Id column sits at SubItems(1); listCheck fills it with the combo id and
    ''' customOKk parses it back as an integer.
    ''' </summary>
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", CInt(18))
        lstCustom.Columns.Add("Id", CInt(0))
        lstCustom.Columns.Add("Name", CInt(180))
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub

    ''' <summary>
    ''' Puts the form into new mode: courseSubjectTrialId becomes -1, the custom panel closes, and
    ''' every combo and the grid are refilled from the database.
    ''' </summary>
    Private Sub refreshForm()
        ' Set form to new record mode
        editmode = changeMode(Me, cnstFormCaption, False)

        'Clear textboxes
        uTxtClear(txtOrder, txtMaxMark)

        'Enable controls
        uEnableControls(True, gvCourseSubTrial, cboSection, cboCourse, cboSubject, cboPart, cboAssessment, cboTerm, cboTrial, txtMaxMark, btnSave, btnEdit, btnDelete)

        ' Order is entered only for parts 2 and 3, and enableOrder turns the box back on once such
        ' a part is chosen.
        txtOrder.Enabled = False
        courseSubjectTrialId = -1
        pnlCustom.Visible = False
        chkCustomSelectAll.Checked = False

        ' Both stored custom lists are dropped, so a new entry cannot reuse course or subject ids
        ' picked before the refresh.
        contentDelete(clscustomarray.Course)
        contentDelete(clscustomarray.Subject)

        'Fill combo boxes
        fillCombo()

        'Fill grid
        fillgrid()

        cboSection.Select()

        ' Enable save,refresh,close 
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)

        strEssOnlineSchoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg, Nothing)

    End Sub

    ''' <summary>
    ''' Section and term load fully, but every dependent combo gets a WHERE 1=2 query, which returns
    ''' no rows. Course through trial therefore stay empty until the user makes the choices above
    ''' them.
    ''' </summary>
    Private Sub fillCombo()
        'Fill Section combo
        cboSection.DataSource = Nothing
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        'Fill Course combo
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        'Fill Part combo
        cboPart.DataSource = Nothing
        ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        'Fill Subject combo
        cboSubject.DataSource = Nothing
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        'Fill Assessment Type combo
        cboAssessment.DataSource = Nothing
        ucboFillBySort("AssessmentId", "AssessmentName", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        'Fill Term Combo
        cboTerm.DataSource = Nothing
        ucboFillBySort("TermId", "TermName", "USATermMaster", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)

        'Fill Trial Combo
        cboTrial.DataSource = Nothing
        ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub

    ''' <summary>
    ''' -99999 is the value the validators treat as nothing chosen. In that case the course list is
    ''' reloaded empty; otherwise it holds the section's courses, ordered by CourseOrder.
    ''' </summary>
    Private Sub fillCourse()
        'If no Section selected then exit
        If cboSection.SelectedValue = -99999 Then
            ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, True, True, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds the part list for the current course choice. Through getCurrentCourseId it also
    ''' leaves cboCourse.Tag as the comma list of course ids that fillSubject, fillAssessment,
    ''' isValidTrial and save splice into IN(...) clauses, so it must run before any of them.
    ''' </summary>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        'If no Course selected then fill empty
        If cboCourse.Items.Count = 2 Then
            ' A course list of two items has no selectable course, because getCurrentCourseId
            ' takes real ids only from index 2 on.
            ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            getCurrentCourseId()
            If cboCourse.SelectedValue = -9999 Then
                ' For -9999 the tag names every listed course, and DISTINCT stops a part shared by
                ' several courses from appearing twice.
                ucboFillBySort("DISTINCT USAPartMaster.PartId", "PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseID IN(" & cboCourse.Tag & ") ", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
            ElseIf cboCourse.SelectedValue = -9998 Then
                Dim selectCustom As DataRow()
                ' Finds the stored custom course row by Name. Its Condition text, the name
                ' followed by a list such as In(4,9,12), becomes the whole WHERE filter.
                selectCustom = dsCustom.Tables(0).Select("Name=" & strSQL(clscustomarray.Course))
                ucboFillBySort("DISTINCT USAPartMaster.PartId", "PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE " & selectCustom(0).Item("Condition"), cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
            Else
                ucboFillBySort("USAPartMaster.PartId", "PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
            End If
        End If
        ' getNinethTenthCourse reads the tag just set to decide whether part 1 is preselected.
        ' Section 2 then forces the part combo enabled.
        getNinethTenthCourse()
        If cboSection.SelectedValue = 2 Then
            cboPart.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A part value of -99999 means no part and gives an empty subject list. Otherwise the list
    ''' holds the subjects linked to that part in the courses named by cboCourse.Tag, so fillPart
    ''' must have set the tag first.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        If cboPart.SelectedValue = -99999 Then
            ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If

        ' With the -9999 or -9998 course entry the list gets no SlOrder sort; a single course
        ' sorts by SlOrder. Both queries use the same joins and filters.
        If cboCourse.SelectedValue = -9998 Or cboCourse.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & cboPart.SelectedValue & " AND CourseId IN(" & cboCourse.Tag & ")", cboSubject, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & cboPart.SelectedValue & " AND CourseId IN(" & cboCourse.Tag & ")", cboSubject, conSchool, True, True, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists the assessment types linked to the chosen subject, part and courses. getSubjectId
    ''' first stores the subject id list in cboSubject.Tag, which save, isValidTrial and
    ''' isExisitAssessment later reuse.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        ' In new mode, a subject list of one or two items has no real subject to match, so the
        ' assessment list is left empty. Edit mode always runs the query.
        If editmode = False AndAlso (cboSubject.Items.Count = 2 Or cboSubject.Items.Count = 1) Then
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If

        getSubjectId()

        ' There are three kinds of subject filter: every listed subject through the tag, the
        ' stored custom Condition, or the single selected id. The part and course filters are the
        ' same in all three.
        If cboSubject.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE SubjectId IN (" & cboSubject.Tag & ") AND PartId=" & cboPart.SelectedValue & " AND CourseId IN(" & cboCourse.Tag & ")", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubject.SelectedValue = -9998 Then
            Dim selectCustom As DataRow()
            selectCustom = dsCustom.Tables(0).Select("Name=" & strSQL(clscustomarray.Subject))
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE " & selectCustom(0).Item("Condition") & " AND PartId=" & cboPart.SelectedValue & " AND CourseId IN(" & cboCourse.Tag & ")", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE SubjectId=" & cboSubject.SelectedValue & " AND PartId=" & cboPart.SelectedValue & " AND CourseId IN(" & cboCourse.Tag & ")", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The fillEdit routines rebuild each level from the single ids of the record being loaded,
    ''' without the handling of -9999 and -9998. The loaders must set each combo before calling the
    ''' next routine, because every query reads the selection of the combo above it.
    ''' </summary>
    Private Sub fillEditCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillEditPart()
        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", "PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
    End Sub

    Private Sub fillEditSubject()
        cboSubject.DataSource = Nothing
        ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & cboPart.SelectedValue & " AND CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
    End Sub

    Private Sub fillEditAssessment()
        cboAssessment.DataSource = Nothing
        ' The joins run from part to subject to assessment, so only assessments already linked to
        ' this exact course, part and subject appear, ordered by AssessmentOrder.
        ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE SubjectId=" & cboSubject.SelectedValue & " AND PartId=" & cboPart.SelectedValue & " AND CourseId=" & cboCourse.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "AssessmentOrder", Nothing)
    End Sub

    ''' <summary>
    ''' Selects the first grid row whose hidden course id equals courseId and scrolls to it. Padding
    ''' rows with no value are skipped, and nothing happens when no row matches.
    ''' </summary>
    Private Sub getFocusonCourse(ByVal courseId As Integer)
        ' Loop thru grid and look for Course name
        Dim selectedRowIndex As Integer = -1
        Dim selectedCourseId As Integer = courseId
        For Each row As DataGridViewRow In gvCourseSubTrial.Rows
            ' Add check to avoid null error
            If row.Cells(cxCourseId).Value IsNot Nothing Then
                ' If Course is found, get the row index and break out of loop
                If CInt(row.Cells(cxCourseId).Value) = selectedCourseId Then
                    selectedRowIndex = row.Index
                    Exit For
                End If
            End If
        Next

        ' Focus on the selected index found above.
        If selectedRowIndex <> -1 Then
            gvCourseSubTrial.Rows(selectedRowIndex).Cells(cxCourse).Selected = True
            gvCourseSubTrial.Select()
            ' With full-row selection, selecting the course cell selects its row, so
            ' SelectedRows(0) is that row and the grid scrolls it to the top.
            gvCourseSubTrial.FirstDisplayedScrollingRowIndex = gvCourseSubTrial.SelectedRows(0).Index
        End If
    End Sub

    ''' <summary>
    ''' Example: with -9999 selected and items holding ids 5, 7 and 9 from index 2 on, the tag
    ''' becomes 5,7,9. For -9998 the tag copies customCourseId, and any other value is used on its
    ''' own.
    ''' </summary>
    Private Sub getCurrentCourseId()
        'clears the tag text of cboCourse
        cboCourse.Tag = ""
        If cboCourse.SelectedValue = -9999 Then
            For i As Integer = 2 To cboCourse.Items.Count - 1
                If i = 2 Then
                    Dim dr As DataRowView = CType(cboCourse.Items(i), DataRowView)
                    cboCourse.Tag = dr.Item("Id").ToString
                Else
                    Dim dr As DataRowView = CType(cboCourse.Items(i), DataRowView)
                    cboCourse.Tag &= "," & dr.Item("Id").ToString
                End If
            Next
        ElseIf cboCourse.SelectedValue = -9998 Then
            cboCourse.Tag = customCourseId
        Else
            cboCourse.Tag = cboCourse.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Builds the subject tag the same way getCurrentCourseId builds the course tag. For -9998 it
    ''' takes customCourseId, which customAdd also fills when a custom subject list is confirmed.
    ''' </summary>
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then
            For i As Integer = 2 To cboSubject.Items.Count - 1
                If i = 2 Then
                    Dim dr As DataRowView = CType(cboSubject.Items(i), DataRowView)
                    cboSubject.Tag = dr.Item("Id").ToString
                Else
                    Dim dr As DataRowView = CType(cboSubject.Items(i), DataRowView)
                    cboSubject.Tag &= "," & dr.Item("Id").ToString
                End If
            Next
        ElseIf cboSubject.SelectedValue = -9998 Then
            cboSubject.Tag = customCourseId
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub

    ' Function to validate record before saving
    Private Function isValidSave() As Boolean
        ' The checks run top to bottom and stop at the first failure, so the message names the
        ' earliest problem. The database checks, isValidTrial and isExisitAssessment, run only
        ' once every field is filled.
        If cboSection.SelectedValue = -99999 Then
            uMsgE(" Select Section")
            cboSection.Focus()
            Return False
        ElseIf validPartSave() Then
            uMsgE(" Select Part")
            cboSection.Focus()
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            uMsgE(" Select Part")
            cboPart.Focus()
            Return False
        ElseIf validSubjectSave() Then
            uMsgE("Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf (cboPart.SelectedValue = gcnstPart2Id Or cboPart.SelectedValue = gcnstPart3Id) AndAlso String.IsNullOrWhiteSpace(txtOrder.Text) Then
            uMsgE(" Enter Order")
            txtOrder.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtMaxMark.Text) Then
            uMsgE(" Enter Max.Mark")
            txtMaxMark.Focus()
            Return False
        ElseIf courseSubjectTrialId <= 100 And courseSubjectTrialId <> -1 Then
            uMsgE("Modification is not possible for predefined Course Subject Assessment")
            Return False
        ElseIf isValidTrial() Then
            uMsgE("Assessment already added")
            Return False
        ElseIf (cboPart.SelectedValue = gcnstPart2Id Or cboPart.SelectedValue = gcnstPart3Id) AndAlso isExisitAssessment() Then
            uMsgE("Assessment already added for this Subject")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True, which means invalid, only in new mode when the part list holds a single item
    ''' and nothing is chosen.
    ''' </summary>
    Private Function validPartSave() As Boolean
        If editmode = False Then
            If cboPart.Items.Count = 1 And cboPart.SelectedValue = -99999 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True, which means invalid, only in edit mode when no subject is chosen. In new mode
    ''' this check never fails.
    ''' </summary>
    Private Function validSubjectSave() As Boolean
        If editmode Then
            If cboSubject.SelectedValue = -99999 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs inside the caller's transaction. dtCSA holds every course-subject-assessment row
    ''' matching the course tag, the part, the subject tag and the assessment, so a -9999 or -9998
    ''' choice yields one row per course and subject pair. Edit mode rewrites the loaded record on
    ''' the first pass and returns. New mode inserts a row for each pair that has no row yet for the
    ''' chosen term and trial.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)
        ' Save Course Subject Assessment
        Dim dtCSA, dtCST As New DataTable
        Dim foundRows As DataRow()

        Dim hsTable As New Hashtable
        saveAborted = False

        dtCSA = getDataTable("SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId,USACourseSubjectAssessment.CourseSubjectId " &
                             " From USACoursePart INNER Join (USACourseSubject INNER Join USACourseSubjectAssessment " &
                             "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                             "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId " &
                             "WHERE USACoursePart.CourseId IN(" & cboCourse.Tag & ") AND USACoursePart.PartId=" & cboPart.SelectedValue & " AND " &
                             "USACourseSubject.SubjectId IN (" & cboSubject.Tag & " ) AND USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue, conSchool, tranObj)

        ' The whole trial table is read once, so each pass can look for duplicates in memory with
        ' DataTable.Select.
        dtCST = getDataTable("SELECT USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId " &
                             "FROM USACourseSubjectTrial", conSchool, tranObj)

        ' Stays 0 when dtCSA is empty; SelectedCourseSubjectAssId then ends as 0 and no grid row
        ' is highlighted.
        Dim savedCourseSubjectTrialId As Long

        ' Loop thru result to save course subject trial
        For i As Integer = 0 To dtCSA.Rows.Count - 1
            If Not editmode Then
                ' A match means this pair already has a trial row for the chosen term and trial.
                foundRows = dtCST.Select("CourseSubjectAssessmentId=" & dtCSA.Rows(i).Item("CourseSubjectAssessmentId") & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue)
                ' Example: if this pair's marks for the term and trial are queued for upload, or
                ' completed and not yet downloaded, the whole save stops here.
                If strEssOnlineSchoolId <> "" Then
                    If existEssConnect(CLng(dtCSA.Rows(i).Item("CourseSubjectId")), tranObj) = True Then
                        ' saveAborted makes btnSave_Click roll back whatever earlier passes of
                        ' this loop wrote before the message.
                        uMsgE("Can't Save, mark entry already uploaded")
                        saveAborted = True
                        Exit Sub
                    End If
                End If
                'Add
            Else
                ' The loaded record is excluded, so saving it unchanged is not reported as a
                ' duplicate of itself.
                foundRows = dtCST.Select("CourseSubjectAssessmentId=" & dtCSA.Rows(i).Item("CourseSubjectAssessmentId") & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " AND CourseSubjectTrialId<>" & courseSubjectTrialId)
                If strEssOnlineSchoolId <> "" Then
                    If existEssConnect(CLng(dtCSA.Rows(i).Item("CourseSubjectId")), tranObj) = True Then
                        uMsgE("Can't Save, mark entry already uploaded")
                        Exit Sub
                    End If
                End If
                'Update
                If foundRows.Count = 0 Then
                    ' Only the loaded record's row is rewritten, keyed by courseSubjectTrialId.
                    ' The CourseSubjectAssessmentId written is that of the first dtCSA row, and
                    ' the loop ends after it.
                    hsTable = New Hashtable
                    hsTable.Add("CourseSubjectAssessmentId", dtCSA.Rows(i).Item("CourseSubjectAssessmentId"))
                    hsTable.Add("TermId", cboTerm.SelectedValue)
                    hsTable.Add("TrialId", cboTrial.SelectedValue)
                    ' Part 1 and a blank order both store 0, which fillgrid and the load routines
                    ' show as an empty order box.
                    If cboPart.SelectedValue = gcnstPart1Id Then
                        hsTable.Add("TrialOrder", 0)
                    ElseIf txtOrder.Text = "" Then
                        hsTable.Add("TrialOrder", 0)
                    Else
                        hsTable.Add("TrialOrder", txtOrder.Text)
                    End If
                    hsTable.Add("MaxMark", txtMaxMark.Text)

                    saveRecords("USACourseSubjectTrial", hsTable, "CourseSubjectTrialId=" & courseSubjectTrialId, conSchool, tranObj)
                    SelectedCourseSubjectAssId = CInt(courseSubjectTrialId)
                    Exit Sub
                Else
                    ' On a conflict nothing is written, and the existing row becomes the one
                    ' highlighted after the refresh.
                    SelectedCourseSubjectAssId = CInt(foundRows(0).Item("CourseSubjectTrialId"))
                    uMsgE("Assessment already added")
                    Exit Sub
                End If
            End If
            If Not editmode Then
                If foundRows.Count > 0 Then
                    ' A matching row is updated in place only when course or subject is -9999 or
                    ' -9998, so a batch save can refresh order and mark on rows it made earlier.
                    ' With single choices a match is reported as a duplicate.
                    If (cboCourse.SelectedValue = -9999 Or cboCourse.SelectedValue = -9998) Or (cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998) Then
                        hsTable = New Hashtable
                        ' Once a tool row or a mark entry refers to the trial row, only TrialOrder
                        ' changes and MaxMark keeps its saved value.
                        If isExistingRecord("USACourseSubjectTrialTool", "CourseSubjectTrialId=" & foundRows(0).Item("CourseSubjectTrialId"), tranObj) Or isExistingRecord("USATrialMarkEntry", "CourseSubjectTrialId=" & foundRows(0).Item("CourseSubjectTrialId"), tranObj) Then
                            If cboPart.SelectedValue = gcnstPart1Id Then
                                hsTable.Add("TrialOrder", 0)
                            ElseIf txtOrder.Text = "" Then
                                hsTable.Add("TrialOrder", 0)
                            Else
                                hsTable.Add("TrialOrder", txtOrder.Text)
                            End If
                        Else
                            If cboPart.SelectedValue = gcnstPart1Id Then
                                hsTable.Add("TrialOrder", 0)
                            ElseIf txtOrder.Text = "" Then
                                hsTable.Add("TrialOrder", 0)
                            Else
                                hsTable.Add("TrialOrder", txtOrder.Text)
                            End If
                            hsTable.Add("MaxMark", txtMaxMark.Text)
                        End If
                        saveRecords("USACourseSubjectTrial", hsTable, "CourseSubjectTrialId=" & foundRows(0).Item("CourseSubjectTrialId"), conSchool, tranObj)
                        savedCourseSubjectTrialId = CLng(foundRows(0).Item("CourseSubjectTrialId"))
                    Else
                        ' This exit and the others in the loop leave saveAborted False, so
                        ' btnSave_Click commits whatever earlier passes wrote.
                        SelectedCourseSubjectAssId = CInt(foundRows(0).Item("CourseSubjectTrialId"))
                        uMsgE("Assessment already added")
                        Exit Sub
                    End If
                Else
                    hsTable = New Hashtable
                    ' getNewUnreservedId supplies the key inside the same transaction, and
                    ' saveRecords with an empty condition adds a row rather than updating one.
                    savedCourseSubjectTrialId = getNewUnreservedId("CourseSubjectTrialId", "USACourseSubjectTrial", conSchool, tranObj)
                    hsTable.Add("CourseSubjectTrialId", savedCourseSubjectTrialId)
                    hsTable.Add("CourseSubjectAssessmentId", dtCSA.Rows(i).Item("CourseSubjectAssessmentId"))
                    hsTable.Add("TermId", cboTerm.SelectedValue)
                    hsTable.Add("TrialId", cboTrial.SelectedValue)
                    If cboPart.SelectedValue = gcnstPart1Id Then
                        hsTable.Add("TrialOrder", 0)
                    ElseIf txtOrder.Text = "" Then
                        hsTable.Add("TrialOrder", 0)
                    Else
                        hsTable.Add("TrialOrder", txtOrder.Text)
                    End If
                    hsTable.Add("MaxMark", txtMaxMark.Text)
                    saveRecords("USACourseSubjectTrial", hsTable, "", conSchool, tranObj)
                End If
            End If
        Next
        ' After a batch save, the last row written or updated is the one highlighted.
        SelectedCourseSubjectAssId = CInt(savedCourseSubjectTrialId)
    End Sub

    ''' <summary>
    ''' After a save, the choices above term are kept, so the next trial for the same subject is
    ''' quick to enter; only trial, order and max mark are cleared. In edit mode the
    ''' course-to-assessment chain is refilled through the new-mode fills and the old ids restored.
    ''' The form then returns to new mode.
    ''' </summary>
    Private Sub saveRefresh()
        ' -99999 is the value meaning nothing chosen.
        cboTrial.SelectedValue = -99999

        uTxtClear(txtMaxMark, txtOrder)
        fillgrid()
        cboTerm.Focus()

        ' Enable fields
        uEnableControls(True, cboSection, cboCourse, cboSubject, cboAssessment, cboTerm, cboTrial, txtMaxMark)

        ' Enable save and delete
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        If editmode = True Then
            ' The ids are captured before the refills, because clearing DataSource loses the
            ' selection.
            Dim selectedCourse As Integer = CInt(cboCourse.SelectedValue)
            Dim selectedSubject As Integer = CInt(cboSubject.SelectedValue)
            Dim selectedAssessmentId As Integer
            Dim selectedPart As Integer = CInt(cboPart.SelectedValue)
            selectedAssessmentId = CInt(cboAssessment.SelectedValue)
            'clears the relevant combo box
            cboCourse.DataSource = Nothing
            'fills the combo box
            fillCourse()
            'Sets the combo to the selected course
            cboCourse.SelectedValue = selectedCourse
            cboPart.DataSource = Nothing
            fillPart()
            cboPart.SelectedValue = selectedPart
            cboSubject.DataSource = Nothing
            fillSubject()
            cboSubject.SelectedValue = selectedSubject
            cboAssessment.DataSource = Nothing
            fillAssessment()
            cboAssessment.SelectedValue = selectedAssessmentId
        End If
        ' Must run after fillgrid has reloaded the rows, or the saved id could not be found.
        getFocusonCourseSubjectAssessmentId(SelectedCourseSubjectAssId)
        ' Set form to new record mode
        editmode = changeMode(Me, cnstFormCaption, False)
        ' -1 marks new mode for the predefined-id checks in isValidSave and isValidDelete.
        courseSubjectTrialId = -1
        enableMaxMark()
        enableOrder()
    End Sub

    ''' <summary>
    ''' The width list gives relative weights, and 0 hides a column. The Course column then takes
    ''' the remaining width.
    ''' </summary>
    Private Sub initGrid()

        'Fill Headers
        uDgdfillHeader(gvCourseSubTrial, "CourseSubjectTrialId", "SectionID", "CourseID", "Course", "PartId", "PartDetails", "SubjectId", "Subject", "TermId", "Term", "Assessment Type", "Order", "AssessmentId", "TrialId", "Assessment", "Max. Mark", "CourseSubjectId")

        'Set Column Width
        uDgdSetColumnWidthAuto(gvCourseSubTrial, 0, 0, 0, 1, 0, 0, 0, 3, 0, 1, 2, 1, 0, 0, 3, 1, 0)

        'Set Column Align
        udgdColumnAlign(gvCourseSubTrial, DataGridViewContentAlignment.MiddleLeft, cxCouseSubTrialId, cxSectionId, cxCourseId, cxCourse, cxPartId, cxPartDetails, cxSubjectId, cxSubject, cxAssessmentId, cxAssessment, cxTermId, cxTerm, cxTrialId, cxTrial, cxCourseSubjectId)
        udgdColumnAlign(gvCourseSubTrial, DataGridViewContentAlignment.MiddleCenter, cxTrialOrder)
        udgdColumnAlign(gvCourseSubTrial, DataGridViewContentAlignment.MiddleRight, cxMaxMark)

        'Set Column sorting
        udgdColumnNotSortable(gvCourseSubTrial, cxCouseSubTrialId, cxSectionId, cxCourseId, cxCourse, cxPartId, cxPartDetails, cxSubjectId, cxSubject, cxAssessmentId, cxAssessment, cxTermId, cxTerm, cxTrialId, cxTrial, cxMaxMark, cxTrialOrder, cxCourseSubjectId)

        With gvCourseSubTrial

            'Set more Column Width
            .Columns(cxCourse).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            'Set other grid properties
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect

            ' Every visible column is read-only, so the grid only picks rows; edits go through the
            ' combos and text boxes.
            .Columns(cxCourse).ReadOnly = True
            .Columns(cxPartDetails).ReadOnly = True
            .Columns(cxSubject).ReadOnly = True
            .Columns(cxAssessment).ReadOnly = True
            .Columns(cxTerm).ReadOnly = True
            .Columns(cxTrial).ReadOnly = True
            .Columns(cxTrialOrder).ReadOnly = True
            .Columns(cxMaxMark).ReadOnly = True
        End With
    End Sub

    ' Fill grid
    Sub fillgrid()
        ' Get records to be displayed, and fill the grid.
        Dim dt As New DataTable
        ' The seven courses looked up here may show parts 1, 2 and 3; every other course shows
        ' only part 1 rows. selectCourseSubjectTrial and getNinethTenthCourse look up the same
        ' seven ids again.
        Dim selectedCId As String = getCourseId(conSchool, gcnstCourseONE)
        Dim selectedCId2 As String = getCourseId(conSchool, gcnstCourseTwo)
        Dim selectedCId3 As String = getCourseId(conSchool, gcnstCourseThree)
        Dim selectedCId4 As String = getCourseId(conSchool, gcnstCourseFour)
        Dim selectedCId5 As String = getCourseId(conSchool, gcnstCourseFive)
        Dim selectedCId9 As String = getCourseId(conSchool, gcnstCourseNine)
        Dim selectedCId10 As String = getCourseId(conSchool, gcnstCourseTen)

        ' The rows come ordered by course, subject, term, assessment and trial order. This puts
        ' equal values next to each other, so the CellPainting handler can blend repeated course,
        ' subject, term and assessment cells.
        dt = getDataTable("SELECT USACourseSubjectTrial.CourseSubjectTrialId,Courses.SectionID, Courses.CourseID, Courses.Description AS Course, " &
                          "USAPartMaster.PartId, USAPartMaster.PartName+' '+USAPartMaster.Description AS PartDetails, USASubjectMaster.SubjectId, " &
                          "USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort AS AssessmentName, " &
                          "USATermMaster.TermId, USATermMaster.TermName, USATrialMaster.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.TrialOrder," &
                          "USACourseSubjectTrial.MaxMark,USACourseSubjectAssessment.CourseSubjectId   " &
                          "From USATrialMaster INNER Join (USATermMaster INNER Join (USASubjectMaster INNER Join (USAPartMaster INNER Join ((((Courses " &
                          "INNER Join USACoursePart On Courses.CourseId = USACoursePart.CourseId) INNER Join  USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                          "INNER Join (USAAssessmentMaster INNER Join USACourseSubjectAssessment On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) " &
                          "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER Join  USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                          "ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " &
                          " WHERE ((Courses.CourseID IN(" & strCSV(selectedCId) & "," & strCSV(selectedCId2) & "," & strCSV(selectedCId3) & "," & strCSV(selectedCId4) & "," & strCSV(selectedCId5) & "," & strCSV(selectedCId9) & "," & strCSV(selectedCId10) & ") AND " &
                          " USAPartMaster.PartId IN(1,2,3)) OR" & vbCrLf &
                          "                        (Courses.CourseID NOT IN(" & strCSV(selectedCId) & "," & strCSV(selectedCId2) & "," & strCSV(selectedCId3) & "," & strCSV(selectedCId4) & "," & strCSV(selectedCId5) & "," & strCSV(selectedCId9) & "," & strCSV(selectedCId10) & ") AND " &
                          " USAPartMaster.PartId IN(1) ) ) " &
                          "Order By " &
                          "Courses.CourseOrder,USACourseSubject.SlOrder, USATermMaster.TermOrder, USACourseSubjectAssessment.AssessmentOrder,USAAssessmentMaster.AssessmentShort, USACourseSubjectTrial.TrialOrder,USATrialMaster.TrialName", conSchool, Nothing)

        ' The grid is always padded to cnstGridMinRows rows. Example: 30 records fill the 25
        ' padding rows and add 5 more, while 10 records leave 15 empty rows whose id cell stays
        ' Nothing.
        With gvCourseSubTrial

            ' Remove rows, leave headers
            .Rows.Clear()

            ' Add the minimum rows
            .Rows.Add(cnstGridMinRows)

            For i As Integer = 0 To dt.Rows.Count - 1

                ' Add rows if more than min rows needed
                If i >= .Rows.Count Then .Rows.Add()

                ' Assign values to cells
                .Rows(i).Cells(cxCouseSubTrialId).Value = dt.Rows(i).Item("CourseSubjectTrialId")
                .Rows(i).Cells(cxSectionId).Value = dt.Rows(i).Item("SectionID")
                .Rows(i).Cells(cxCourseId).Value = dt.Rows(i).Item("CourseID")
                .Rows(i).Cells(cxCourse).Value = dt.Rows(i).Item("Course")
                .Rows(i).Cells(cxPartId).Value = dt.Rows(i).Item("PartId")
                .Rows(i).Cells(cxPartDetails).Value = dt.Rows(i).Item("PartDetails")
                .Rows(i).Cells(cxSubjectId).Value = dt.Rows(i).Item("SubjectId")
                .Rows(i).Cells(cxSubject).Value = dt.Rows(i).Item("SubjectName")
                .Rows(i).Cells(cxAssessmentId).Value = dt.Rows(i).Item("AssessmentId")
                .Rows(i).Cells(cxAssessment).Value = dt.Rows(i).Item("AssessmentName")
                .Rows(i).Cells(cxTermId).Value = dt.Rows(i).Item("TermId")
                .Rows(i).Cells(cxTerm).Value = dt.Rows(i).Item("TermName")
                .Rows(i).Cells(cxTrialId).Value = dt.Rows(i).Item("TrialId")
                .Rows(i).Cells(cxTrial).Value = dt.Rows(i).Item("TrialName")
                .Rows(i).Cells(cxCourseSubjectId).Value = dt.Rows(i).Item("CourseSubjectId")
                ' A stored order of 0 shows as blank, matching the way save stores a blank or part
                ' 1 order as 0.
                If dt.Rows(i).Item("TrialOrder") = 0 Then
                    .Rows(i).Cells(cxTrialOrder).Value = ""
                Else
                    .Rows(i).Cells(cxTrialOrder).Value = dt.Rows(i).Item("TrialOrder")
                End If
                .Rows(i).Cells(cxMaxMark).Value = dt.Rows(i).Item("MaxMark")
            Next

            dt.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Sets up the shared frmSelect dialog with the same joins and course-part filter as fillgrid,
    ''' seven visible columns and a position relative to this form. ShowDialog blocks until the user
    ''' closes it, and btnEdit_Click then reads the choice from gSelectReturnId.
    ''' </summary>
    Private Sub selectCourseSubjectTrial()
        With frmSelect
            Dim selectedCId As String = getCourseId(conSchool, gcnstCourseONE)
            Dim selectedCId2 As String = getCourseId(conSchool, gcnstCourseTwo)
            Dim selectedCId3 As String = getCourseId(conSchool, gcnstCourseThree)
            Dim selectedCId4 As String = getCourseId(conSchool, gcnstCourseFour)
            Dim selectedCId5 As String = getCourseId(conSchool, gcnstCourseFive)
            Dim selectedCId9 As String = getCourseId(conSchool, gcnstCourseNine)
            Dim selectedCId10 As String = getCourseId(conSchool, gcnstCourseTen)
            ' The first field is the id handed back. The three trailing '' literals fill the
            ' remaining column slots with empty text.
            .LoadSelectDet("USACourseSubjectTrial.CourseSubjectTrialId", "Courses.Description", " USASubjectMaster.SubjectName", "USATermMaster.TermName", "USAAssessmentMaster.AssessmentShort ", "USACourseSubjectTrial.TrialOrder", "USATrialMaster.TrialName", "USACourseSubjectTrial.MaxMark", "''", "''", "''")
            .currTable = " USATrialMaster INNER Join (USATermMaster INNER Join (USASubjectMaster INNER Join (USAPartMaster INNER Join ((((Courses " &
                         "INNER Join USACoursePart On Courses.CourseId = USACoursePart.CourseId) INNER Join  USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                         "INNER Join (USAAssessmentMaster INNER Join USACourseSubjectAssessment On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) " &
                         "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER Join  USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                         "ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId "
            .currOrderBy = "Courses.CourseOrder, USAPartMaster.PartOrder, USACourseSubject.SlOrder,  USACourseSubjectAssessment.AssessmentOrder,USATermMaster.TermOrder, USACourseSubjectTrial.TrialOrder,USATrialMaster.TrialName "
            .IsExtendedSearch = True

            .currLeft = Location.X + 17
            .currTop = Location.Y + 170

            .currConn = conSchool
            .currWhere = " ((Courses.CourseID IN(" & strCSV(selectedCId) & "," & strCSV(selectedCId2) & "," & strCSV(selectedCId3) & "," & strCSV(selectedCId4) & "," & strCSV(selectedCId5) & "," & strCSV(selectedCId9) & "," & strCSV(selectedCId10) & ") AND " &
                    " USAPartMaster.PartId IN(1,2,3)) OR" & vbCrLf &
                    "                        (Courses.CourseID NOT IN(" & strCSV(selectedCId) & "," & strCSV(selectedCId2) & "," & strCSV(selectedCId3) & "," & strCSV(selectedCId4) & "," & strCSV(selectedCId5) & "," & strCSV(selectedCId9) & "," & strCSV(selectedCId10) & ") AND " &
                    " USAPartMaster.PartId IN(1) ) )"
            .currFormHW(gvCourseSubTrial.Height, gvCourseSubTrial.Width)
            .currCapName1 = "Course"
            .currCapName2 = "Subject"
            .currCapName3 = "Term"
            .currCapName4 = "Assessment Type"
            .currCapName5 = "Order"
            .currCapName6 = "Assessment"
            .currCapName7 = "Max. Mark"
            .currColWidth(1, 3, 1, 2, 1, 2.5, 1.5, 0, 0, 0)
            .currCols = 7
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Loads one record by id for editing. Each combo is set before the next fillEdit routine runs,
    ''' because every such query reads the combo above it. The course and subject tags are set to
    ''' single ids so the IN(...) clauses in save and validation still work.
    ''' </summary>
    Private Sub loadCourseSubjectTrial(ByVal id As Long)
        ' Enable relevant fields
        uEnableControls(True, txtMaxMark, btnSave, btnDelete)
        Dim dtLoad As New DataTable

        dtLoad = getDataTable("SELECT USACourseSubjectTrial.CourseSubjectTrialId, Courses.SectionID, USACoursePart.CourseId, USACoursePart.PartId, USACourseSubject.SubjectId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, " &
                          "USACourseSubjectTrial.TrialId, USACourseSubjectTrial.TrialOrder, USACourseSubjectTrial.MaxMark,USACourseSubjectAssessment.CourseSubjectId " &
                          " From Courses INNER Join (USACoursePart INNER Join (USACourseSubject INNER Join (USACourseSubjectAssessment INNER Join USACourseSubjectTrial " &
                          "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                          "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                          "ON Courses.CourseId = USACoursePart.CourseId " &
                          " WHERE USACourseSubjectTrial.CourseSubjectTrialId=" & id, conSchool, Nothing)

        'Get data and fill combos, fill textboxes and label in edit mode if found
        If dtLoad.Rows.Count > 0 Then
            ' In edit mode
            editmode = changeMode(Me, cnstFormCaption, True)
            cboCourse.Tag = Nothing
            cboSubject.Tag = Nothing

            'Save Course SubjectId
            courseSubjectTrialId = CLng(id)
            'Show Combos Id Text
            cboSection.SelectedValue = dtLoad.Rows(0).Item("SectionID")
            fillEditCourse()
            cboCourse.SelectedValue = dtLoad.Rows(0).Item("CourseId")
            cboCourse.Tag = dtLoad.Rows(0).Item("CourseId")
            fillEditPart()
            cboPart.SelectedValue = dtLoad.Rows(0).Item("PartId")
            fillEditSubject()
            cboSubject.SelectedValue = dtLoad.Rows(0).Item("SubjectId")
            cboSubject.Tag = dtLoad.Rows(0).Item("SubjectId")
            fillEditAssessment()
            cboAssessment.SelectedValue = dtLoad.Rows(0).Item("AssessmentId")
            cboTerm.SelectedValue = dtLoad.Rows(0).Item("TermId")
            'Fill TrialCombo
            fillTrial()
            cboTrial.SelectedValue = dtLoad.Rows(0).Item("TrialId")
            enableOrder()

            ' If the trial id was not in the refilled trial list, the selection stays empty. The
            ' combo is then reset to -99999 instead of loading order and mark.
            If cboTrial.SelectedValue <> Nothing Then
                If dtLoad.Rows(0).Item("TrialOrder") = 0 Then
                    txtOrder.Text = ""
                Else
                    txtOrder.Text = CStr(dtLoad.Rows(0).Item("TrialOrder"))
                End If
                txtMaxMark.Text = CStr(dtLoad.Rows(0).Item("MaxMark"))
                ' Decides which controls stay editable, according to what already refers to this
                ' trial row.
                isExistIdInOtherTables()
                btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
                If strEssOnlineSchoolId <> "" Then
                    ' The Boolean result is not used here. The call matters for its side effect:
                    ' when marks are already uploaded it disables max mark, save and delete.
                    existEssConnect(CLng(dtLoad.Rows(0).Item("CourseSubjectId")))
                End If
            Else
                cboTrial.SelectedValue = -99999
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same load as loadCourseSubjectTrial, but reads the current grid row's hidden cells
    ''' instead of running a query.
    ''' </summary>
    Private Sub loadCourseSubjectTrialList()
        ' Enable relevant fields
        uEnableControls(True, txtMaxMark, btnSave, btnDelete)

        ' Padding rows have no id; Nothing compares equal to 0 here, so Enter or double-click on
        ' such a row does nothing.
        If gvCourseSubTrial.CurrentRow.Cells(cxCouseSubTrialId).Value <> 0 Then
            ' In edit mode
            editmode = changeMode(Me, cnstFormCaption, True)
            cboCourse.Tag = Nothing
            cboSubject.Tag = Nothing

            'Save Course SubjectId
            courseSubjectTrialId = CLng(gvCourseSubTrial.CurrentRow.Cells(cxCouseSubTrialId).Value)
            'To generate SelectedCourseSubjectAssId
            SelectedCourseSubjectAssId = CInt(courseSubjectTrialId)
            'Show Combos Id Text
            cboSection.SelectedValue = gvCourseSubTrial.CurrentRow.Cells(cxSectionId).Value
            fillEditCourse()
            cboCourse.SelectedValue = gvCourseSubTrial.CurrentRow.Cells(cxCourseId).Value
            cboCourse.Tag = gvCourseSubTrial.CurrentRow.Cells(cxCourseId).Value
            fillEditPart()
            cboPart.SelectedValue = gvCourseSubTrial.CurrentRow.Cells(cxPartId).Value
            fillEditSubject()
            cboSubject.SelectedValue = gvCourseSubTrial.CurrentRow.Cells(cxSubjectId).Value
            cboSubject.Tag = gvCourseSubTrial.CurrentRow.Cells(cxSubjectId).Value
            fillEditAssessment()
            cboAssessment.SelectedValue = gvCourseSubTrial.CurrentRow.Cells(cxAssessmentId).Value
            cboTerm.SelectedValue = gvCourseSubTrial.CurrentRow.Cells(cxTermId).Value
            'Fill TrialCombo
            fillTrial()
            enableOrder()
            cboTrial.SelectedValue = gvCourseSubTrial.CurrentRow.Cells(cxTrialId).Value

            If cboTrial.SelectedValue <> Nothing Then
                ' The grid already shows order 0 as blank, so the cell text is copied as it is.
                txtOrder.Text = CStr(gvCourseSubTrial.CurrentRow.Cells(cxTrialOrder).Value)
                txtMaxMark.Text = CStr(gvCourseSubTrial.CurrentRow.Cells(cxMaxMark).Value)
                isExistIdInOtherTables()
                btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
                If strEssOnlineSchoolId <> "" Then
                    existEssConnect(CLng(gvCourseSubTrial.CurrentRow.Cells(cxCourseSubjectId).Value))
                End If
            Else
                fillTrial()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A tool row or mark entry freezes every choice and max mark. A termly conversion setting or a
    ''' periodic assessment group freezes the same fields but moves focus to the order box.
    ''' Otherwise only section and course are fixed, and subject down to max mark stay open. In the
    ''' last two cases enableMaxMark runs afterwards, so max mark is editable again for parts other
    ''' than 2 and 3.
    ''' </summary>
    Private Sub isExistIdInOtherTables()
        If isExistingRecord("USACourseSubjectTrialTool", "CourseSubjectTrialId=" & courseSubjectTrialId, Nothing) Or isExistingRecord("USATrialMarkEntry", "CourseSubjectTrialId=" & courseSubjectTrialId, Nothing) Then
            enableMaxMark()
            uEnableControls(False, cboSection, cboCourse, cboPart, cboSubject, cboAssessment, cboTerm, cboTrial, txtMaxMark)
        ElseIf isExistinFinalSettings() = True Or isExistinCwisePAGroup() = True Then
            uEnableControls(False, cboSection, cboCourse, cboPart, cboSubject, cboAssessment, cboTerm, cboTrial, txtMaxMark)
            enableMaxMark()
            txtOrder.Focus()
        Else
            uEnableControls(False, cboSection, cboCourse)
            uEnableControls(True, cboSubject, cboAssessment, cboTerm, cboTrial, txtMaxMark)
            enableMaxMark()
            cboSubject.Focus()
        End If
    End Sub

    Private Function isExistinFinalSettings() As Boolean
        Dim selectCmd As New OleDbCommand
        ' getCourseSubjectAssessmentId resolves the link id for the current course, part, subject
        ' and assessment. The query then asks whether a termly final setting for that id names
        ' this term and trial.
        courseSubjectAssessmentId = CStr(getCourseSubjectAssessmentId(conSchool, CLng(cboCourse.SelectedValue), CLng(cboPart.SelectedValue), CLng(cboSubject.SelectedValue), CLng(cboAssessment.SelectedValue)))
        Dim selectCmdText As String = "SELECT 1" & vbNewLine &
                                     "FROM USACourseFinalSetting INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId" & vbNewLine &
                                     "WHERE (((USACourseFinalSetting.CourseSubjectAssessmentId)= " & courseSubjectAssessmentId & ") AND ((USACourseFinalSetting.TermId)= " & cboTerm.SelectedValue &
                                     " ) AND ((USACourseFinalSettingDet.TrialId)= " & cboTrial.SelectedValue & "))"
        selectCmd = New OleDbCommand(selectCmdText, conSchool)
        ' Because of SELECT 1, ExecuteScalar returns 1 when any row matches.
        If selectCmd.ExecuteScalar() = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs the same kind of check against course-wise periodic assessment groups, keyed directly
    ''' by course, term, assessment type and trial.
    ''' </summary>
    Private Function isExistinCwisePAGroup() As Boolean
        Dim selectCmd As New OleDbCommand
        Dim selectCmdText As String = "Select 1" & vbNewLine &
                                      "FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet On USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId" & vbNewLine &
                                      "WHERE (((USACoursePeriodicAssessment.CourseId)= " & cboCourse.SelectedValue & ") AND ((USACoursePeriodicAssessment.TermId)= " & cboTerm.SelectedValue &
                                      ") AND ((USACoursePeriodicAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACoursePeriodicAssessmentDet.TrialId)= " & cboTrial.SelectedValue & "))"
        selectCmd = New OleDbCommand(selectCmdText, conSchool)
        If selectCmd.ExecuteScalar() = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ' Function to validate record before deleting
    Private Function isValidDelete() As Boolean
        ' Deleting needs a loaded record that is not predefined (ids 1 to 100) and is not used by
        ' a termly conversion setting or a periodic group. The combined message is tried first, so
        ' when both uses exist both are named.
        If editmode = False Then
            uMsgD("in 'New' Mode")
            Return False
        ElseIf courseSubjectTrialId <> -1 And courseSubjectTrialId <= 100 Then
            uMsgE("Deletion Is Not possible For predefined Course Subject Assessment")
            cboSection.Focus()
            Return False
        ElseIf isExistinFinalSettings() = True And isExistinCwisePAGroup() = True Then
            uMsgE("Can't Delete; Termly Conversion Settings and Course Wise Periodic Assessment Group already done.")
            cboSection.Focus()
            Return False
        ElseIf isExistinFinalSettings() = True Then
            uMsgE("Can't Delete; Termly Conversion Settings already done.")
            cboSection.Focus()
            Return False
        ElseIf isExistinCwisePAGroup() = True Then
            uMsgE("Can't Delete; Course Wise Periodic Assessment Group already done.")
            cboSection.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub delete()
        ' Only the trial row is removed; the link rows it points to are kept.
        deleteRecords("USACourseSubjectTrial", "CourseSubjectTrialId=" & courseSubjectTrialId, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Must run once, before anything reads dsCustom.Tables(0).
    ''' </summary>
    Private Sub customok()
        With dsCustom
            .Clear()
            .Tables.Add()
            .Tables(0).Columns.Add("Name")
            .Tables(0).Columns.Add("Condition")
            .Tables(0).Columns.Add("Id")
        End With
    End Sub

    ''' <summary>
    ''' Example: with six items of which the second and fifth are checked, strarray starts with
    ''' their two ids in list order and index becomes 2. btnCustomOK_Click tests index to see
    ''' whether anything was chosen.
    ''' </summary>
    Private Sub customOKk()
        ' strarray is grown so that every list item has a slot.
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked = True Then
                strarray(index) = CInt(lstCustom.Items(i).SubItems(1).Text)
                index += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes every stored custom row with this Name. AcceptChanges commits the deletions, so
    ''' later row counts and lookups no longer see them.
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
    ''' Joins the first index values of the array, so customOKk must run just before. Example: index
    ''' 3 with ids 4, 9 and 12 gives customCourseId 4,9,12 and a Condition of the name followed by
    ''' In(4,9,12). Callers remove any earlier row with the same Name first.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        dsCustom.AcceptChanges()
        Dim condition As String

        'Concatinates the course id
        For i As Integer = 0 To index - 1
            If i = 0 Then
                customCourseId = CStr(value(i))
            Else
                customCourseId &= "," & CStr(value(i))
            End If
        Next
        condition = Name & " In(" & customCourseId & ") "
        ' The new row's index equals the row count taken before the add.
        Dim rwIndex As Integer = dsCustom.Tables(0).Rows.Count

        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(rwIndex).Item("Name") = Name
        dsCustom.Tables(0).Rows(rwIndex).Item("Condition") = condition
        dsCustom.Tables(0).Rows(rwIndex).Item("Id") = customCourseId

    End Sub

    ''' <summary>
    ''' Rebuilds the checklist from the combo's items from index 2 on, skipping the two leading
    ''' entries. It then re-checks the ids of any stored selection with this name, so reopening the
    ''' panel shows the last choice.
    ''' </summary>
    Private Sub listCheck(ByVal name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        For i As Integer = 2 To cbo.Items.Count - 1
            Dim lstitem As New ListViewItem
            ' Column 0 of each combo row is the id and column 1 the name; they land in SubItems 1
            ' and 2, after the item's own text.
            lstitem.SubItems.Add(cbo.Items(i)(0))
            lstitem.SubItems.Add(cbo.Items(i)(1))
            lstCustom.Items.Add(lstitem)
        Next
        For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i).Item("Name") = name Then
                ' The ids come back as strings, so they are compared with the list's id text.
                arrayId = Split(CStr(dsCustom.Tables(0).Rows(i).Item("Id")), ",")
            End If
        Next
        If Not IsNothing(arrayId) Then
            For i As Integer = 0 To arrayId.Length - 1
                For j As Integer = 0 To lstCustom.Items.Count - 1
                    If arrayId(i) = lstCustom.Items(j).SubItems(1).Text Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Places the panel just under the combo. The combo's coordinates are relative to
    ''' gbCourseSubject, so the group box offset is added.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        customEnableCtrls()
        pnlCustom.Focus()
        pnlCustom.Location = New Point(cbo.Left + gbCourseSubject.Left, cbo.Top + cbo.Height + gbCourseSubject.Top)
        pnlCustom.BringToFront()
    End Sub
    ''' <summary>
    ''' While the panel is open, everything is locked except the combo that opened it. This depends
    ''' on ctrl having been set first.
    ''' </summary>
    Private Sub customEnableCtrls()
        enableMaxMark()
        uEnableControls(False, gvCourseSubTrial, cboSection, cboAssessment, cboTerm, cboTrial, txtMaxMark, txtOrder, btnSave, btnEdit, btnDelete)
        If ctrl.Name = "cboCourse" Then
            uEnableControls(False, cboSubject)
            uEnableControls(True, cboCourse)
        ElseIf ctrl.Name = "cboSubject" Then
            uEnableControls(True, cboSubject)
            uEnableControls(False, cboCourse)
        End If
    End Sub

    ''' <summary>
    ''' Always leaves the part combo enabled. getEnablePart, which preselects part 1, runs for a
    ''' single course outside the seven looked up here, and for a multi-course tag whose text
    ''' differs from allId.
    ''' </summary>
    Private Sub getNinethTenthCourse()
        uEnableControls(True, cboPart)
        Dim allId As String
        Dim selectedCId As String = getCourseId(conSchool, gcnstCourseONE)
        Dim selectedCId2 As String = getCourseId(conSchool, gcnstCourseTwo)
        Dim selectedCId3 As String = getCourseId(conSchool, gcnstCourseThree)
        Dim selectedCId4 As String = getCourseId(conSchool, gcnstCourseFour)
        Dim selectedCId5 As String = getCourseId(conSchool, gcnstCourseFive)
        Dim selectedCId9 As String = getCourseId(conSchool, gcnstCourseNine)
        Dim selectedCId10 As String = getCourseId(conSchool, gcnstCourseTen)
        ' The ids are joined in the order selectedCId9, selectedCId10, selectedCId, then
        ' selectedCId2 to selectedCId5, for the exact text comparison below.
        allId = selectedCId9 & "," & selectedCId10 & "," & selectedCId & "," & selectedCId2 & "," & selectedCId3 & "," & selectedCId4 & "," & selectedCId5
        Dim tagId() As String = Split(CStr(cboCourse.Tag), ",")
        Dim c As String = CStr(cboCourse.Tag)
        ' The loop body runs at most once. On the first pass it calls getEnablePart when the tag
        ' text differs from allId; otherwise it does nothing.
        If tagId.Length > 1 Then
            For i As Integer = 0 To c.Length - 1
                If allId <> c Then
                    getEnablePart()
                    Exit For
                End If
            Next
        Else
            ' A single course among the seven keeps the part combo open for a free choice.
            If selectedCId9 = c Or selectedCId10 = c Or selectedCId = c Then
                uEnableControls(True, cboPart)
            ElseIf selectedCId2 = c Or selectedCId3 = c Then
                uEnableControls(True, cboPart)
            ElseIf selectedCId4 = c Or selectedCId5 = c Then
                uEnableControls(True, cboPart)
            Else
                getEnablePart()
            End If
        End If
    End Sub

    ''' <summary>
    ''' If the part list has more than one item and one of them starts with the gcnstPart1 text,
    ''' part 1 is preselected. Otherwise the part is cleared to -99999.
    ''' </summary>
    Private Sub getEnablePart()
        If cboPart.Items.Count > 1 Then
            If cboPart.FindString(gcnstPart1) <> -1 Then
                cboPart.SelectedValue = CInt(gcnstPart1Id)
            Else
                cboPart.SelectedValue = -99999
            End If
        Else
            cboPart.SelectedValue = -99999
            uEnableControls(True, cboPart)
        End If
    End Sub

    ''' <summary>
    ''' Trials for the chosen assessment type are listed only after a term is chosen. The observer
    ''' update runs the same query when trials change elsewhere.
    ''' </summary>
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        If cboTerm.SelectedValue <> -99999 Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE USATrialMaster.AssessmentId=" & cboAssessment.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Takes the first assessment type that already uses this trial in the tagged courses. Example:
    ''' if the trial is used under type 4 while type 6 is selected, the result is True and the save
    ''' is blocked. No rows, or the same type, give False.
    ''' </summary>
    Private Function isValidTrial() As Boolean
        Dim selectCmdText1 As String
        Dim sqlCmd As New OleDbCommand
        Dim selectCmdText2 As String = " Where 1=1 "

        ' Filters only by trial and the tagged courses, not by part, subject or term.
        selectCmdText2 += " AND TrialId=" & cboTrial.SelectedValue & " AND CourseId IN (" & cboCourse.Tag & ")"
        selectCmdText1 = "SELECT DISTINCT AssessmentId" & vbCrLf &
                         "            FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & vbCrLf &
                         "            INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & vbCrLf &
                         "            INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId  " & selectCmdText2
        sqlCmd = New OleDbCommand(selectCmdText1, conSchool)
        ' Each ExecuteScalar call runs the query again and returns the first row's AssessmentId.
        If Not IsDBNull(sqlCmd.ExecuteScalar) = True And Not IsNothing(sqlCmd.ExecuteScalar) Then
            If sqlCmd.ExecuteScalar = cboAssessment.SelectedValue Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Parts 2 and 3 take no max mark: the box is locked at 0, which also passes the max mark check
    ''' in isValidSave. Other parts reopen the box and clear it only in new mode, so a loaded mark
    ''' survives.
    ''' </summary>
    Private Sub enableMaxMark()
        If cboPart.SelectedValue = gcnstPart2Id Or cboPart.SelectedValue = gcnstPart3Id Then
            uEnableControls(False, txtMaxMark)
            txtMaxMark.Text = CStr(0)
        Else
            uEnableControls(True, txtMaxMark)
            If editmode = False Then
                uTxtClear(txtMaxMark)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order is editable only for parts 2 and 3; save stores 0 for part 1 whatever the box holds.
    ''' </summary>
    Private Sub enableOrder()
        If cboPart.SelectedValue = gcnstPart2Id Or cboPart.SelectedValue = gcnstPart3Id Then
            uEnableControls(True, txtOrder)
        Else
            uEnableControls(False, txtOrder)
        End If
    End Sub

    ''' <summary>
    ''' Proposes the next TrialOrder for one course, part, subject and term through getNewId on the
    ''' joined tables. With any -9999 or -9998 entry, or any missing choice, the box is cleared
    ''' instead.
    ''' </summary>
    Private Sub fillOrder()
        If cboTrial.SelectedValue <> -99999 And cboCourse.SelectedValue <> -99999 And cboPart.SelectedValue <> -99999 And
            cboSubject.SelectedValue <> -99999 And cboTerm.SelectedValue <> -99999 Then
            If cboCourse.SelectedValue = -9999 Or cboCourse.SelectedValue = -9998 Or cboSubject.SelectedValue = -9999 Or cboSubject.SelectedValue = -9998 Then
                uTxtClear(txtOrder)
            Else
                Dim selectedId As Object = "USATrialMaster INNER Join (USATermMaster INNER Join (USASubjectMaster INNER Join (USAPartMaster " &
                           "INNER Join ((((Courses INNER Join USACoursePart On Courses.CourseId = USACoursePart.CourseId) " &
                           "INNER Join  USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                           "INNER Join (USAAssessmentMaster INNER Join USACourseSubjectAssessment On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) " &
                           "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                           "INNER Join  USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                           "On USAPartMaster.PartId = USACoursePart.PartId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " &
                           "On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId  " &
                           "WHERE Courses.CourseID=" & cboCourse.SelectedValue & " AND USAPartMaster.PartId=" & cboPart.SelectedValue & " AND " &
                           "USASubjectMaster.SubjectId=" & cboSubject.SelectedValue & "AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue
                txtOrder.Text = CStr(getNewId("TrialOrder", CStr(selectedId), conSchool, Nothing))
            End If
        Else
            uTxtClear(txtOrder)
        End If
    End Sub
    ''' <summary>
    ''' Counts trial rows for this part, the tagged courses and subjects, and the term, leaving out
    ''' the loaded row in edit mode. Any count above 0 means the subject already has an assessment
    ''' in that term. isValidSave calls it only for parts 2 and 3.
    ''' </summary>
    Private Function isExisitAssessment() As Boolean
        Dim selectCmdText1 As String
        Dim sqlCmd As New OleDbCommand
        Dim selectCmdText2 As String = " WHERE 1=1 "

        If editmode = False Then
            selectCmdText2 += " AND PartId=" & cboPart.SelectedValue & " AND CourseId IN( " & cboCourse.Tag & ")" & "  AND SubjectId IN( " & cboSubject.Tag & ") AND TermId=" & cboTerm.SelectedValue
        Else
            selectCmdText2 += " AND PartId=" & cboPart.SelectedValue & " AND CourseId IN( " & cboCourse.Tag & ")" & "  AND SubjectId IN( " & cboSubject.Tag & ") AND TermId=" & cboTerm.SelectedValue & " AND CourseSubjectTrialId NOT IN ( " & courseSubjectTrialId & ")"
        End If
        selectCmdText1 = "SELECT Count([TrialId]) " & vbCrLf &
                         "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & vbCrLf &
                         "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & vbCrLf &
                         "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " & selectCmdText2
        sqlCmd = New OleDbCommand(selectCmdText1, conSchool)
        If Not IsDBNull(sqlCmd.ExecuteScalar) = True And Not IsNothing(sqlCmd.ExecuteScalar) Then
            If sqlCmd.ExecuteScalar <> 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function getCourseSubjectTrialIds() As DataTable
        Dim dtCSTrialIDs As New DataTable
        dtCSTrialIDs = getDataTable("SELECT USACourseSubjectTrial.CourseSubjectTrialId" & vbNewLine &
                                    "FROM USACourseSubjectTrial INNER JOIN (USACourseFinalSetting INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON (USACourseSubjectTrial.TrialId = USACourseFinalSettingDet.TrialId) AND (USACourseSubjectTrial.TermId = USACourseFinalSetting.TermId) AND (USACourseSubjectTrial.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId)" & vbNewLine &
                                    "WHERE (((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue &
                                    ") AND ((USACourseSubjectTrial.TrialId)='') AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)= " & cboAssessment.SelectedValue & " ))", conSchool, Nothing)
        Return dtCSTrialIDs
    End Function

    ''' <summary>
    ''' Selects the Assessment cell of the row whose hidden trial id matches. Unlike
    ''' getFocusonCourse, it does not scroll.
    ''' </summary>
    Private Sub getFocusonCourseSubjectAssessmentId(ByVal courseSubAssId As Integer)
        Dim selectedCourseId As Integer = courseSubAssId
        Dim selectedRowIndex As Integer = -1
        For Each row As DataGridViewRow In gvCourseSubTrial.Rows
            If row.Cells(cxCouseSubTrialId).Value IsNot Nothing Then
                If CInt(row.Cells(cxCouseSubTrialId).Value).Equals(selectedCourseId) Then
                    selectedRowIndex = row.Index
                    Exit For
                End If
            End If
        Next

        ' Focus on the selected index found above.
        If selectedRowIndex <> -1 Then
            gvCourseSubTrial.Rows(selectedRowIndex).Cells(cxAssessment).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Looks for upload rows for this course subject, term and trial. A queued upload, or a
    ''' completed one whose DownloadStatus is 'N', counts as already uploaded. On a match it also
    ''' disables max mark, save and delete before returning True. sqlTran is passed on so that
    ''' during a save the read runs inside the open transaction.
    ''' </summary>
    Private Function existEssConnect(ByVal courseSubjectId As Long, Optional ByVal sqlTran As OleDbTransaction = Nothing) As Boolean
        Dim dt As New DataTable

        'Check in USAUploadMarkEntryeSSOnline Table
        Dim existStatus As Boolean = False
        dt = getDataTable("Select * From USAUploadMarkEntryeSSOnline WHERE USAUploadMarkEntryeSSOnline.CourseSubjectId= " & courseSubjectId & " AND USAUploadMarkEntryeSSOnline.TermId =" & cboTerm.SelectedValue & " AND USAUploadMarkEntryeSSOnline.TrialId = " & cboTrial.SelectedValue, conSchool, sqlTran)
        If dt.Rows.Count > 0 Then
            Dim foundQueued As DataRow() = dt.Select("UploadStatus='QUEUED'")
            Dim foundCompleted As DataRow() = dt.Select("UploadStatus='COMPLETED' And DownloadStatus='N'")
            If foundQueued.Length > 0 Then
                existStatus = True
            ElseIf foundCompleted.Length > 0 Then
                existStatus = True
            End If

        End If
        If existStatus = True Then
            uEnableControls(False, txtMaxMark, btnSave, btnDelete)
            Return True
        Else
            Return False
        End If

    End Function

#End Region

#Region "Form events"

    Private Sub frmCourseSubjectTrial_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()

            ' Enable save and delete
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            ' The ActiveControl test limits the cascade to changes the user makes in this combo.
            ' Selections set in code by the load routines, while focus is elsewhere, do not refill
            ' the combos below; the other change handlers use the same test.
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboSection" Then
                If cboSection.SelectedValue <> Nothing Then
                    cboCourse.DataSource = Nothing
                    cboCourse.Items.Clear()
                    ' The combos are refilled top down, each fill reading the selection and tag
                    ' left by the one before.
                    fillCourse()
                    fillPart()
                    fillSubject()
                    fillAssessment()
                    cboSection.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboCourse" Then
                If cboCourse.SelectedValue <> Nothing Then
                    ctrl = cboCourse
                    ' The custom entry opens the checklist panel instead of cascading; the
                    ' dependent fills wait for btnCustomOK_Click.
                    If cboCourse.SelectedValue = -9998 Then
                        listCheck(clscustomarray.Course, cboCourse)
                        showSelectCustom(cboCourse)
                        cmbString = clscustomarray.Course
                        cboCourse.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        pnlCustom.Visible = False
                        uEnableControls(True, gvCourseSubTrial, cboSection, cboCourse, cboSubject, cboPart, cboAssessment, cboTerm, cboTrial, txtMaxMark, btnSave, btnEdit, btnDelete)
                        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                        ' Leaving the custom entry drops its stored course list, and fillPart
                        ' rebuilds the course tag for the new choice.
                        contentDelete(clscustomarray.Course)
                        cboCourse.Focus()
                        fillPart()
                        fillSubject()
                        fillAssessment()
                        enableMaxMark()
                    End If
                    ' Scrolls the grid to the first row of the chosen course, when such a row
                    ' exists.
                    getFocusonCourse(CInt(cboCourse.SelectedValue))
                    cboCourse.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboSubject" Then
                If cboSubject.SelectedValue <> Nothing Then
                    ctrl = cboSubject
                    If cboSubject.SelectedValue = -9998 Then
                        listCheck(clscustomarray.Subject, cboSubject)
                        showSelectCustom(cboSubject)
                        cmbString = clscustomarray.Subject
                        cboSubject.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        pnlCustom.Visible = False
                        ' In edit mode only the assessment list is refilled; control states and
                        ' stored custom subjects stay as they were.
                        If editmode = False Then
                            uEnableControls(True, gvCourseSubTrial, cboSection, cboCourse, cboSubject, cboAssessment, cboTerm, cboTrial, txtMaxMark, btnSave, btnEdit, btnDelete)
                            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                            contentDelete(clscustomarray.Subject)
                            enableMaxMark()
                        End If
                        cboSubject.Focus()
                        fillAssessment()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboPart.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            ' F12 opens the assessment-trial form as a child of MainMenu. The Enter handlers move
            ' focus down the fields in entry order.
            If e.KeyCode = Keys.F12 Then
                frmAssessmentTrial.MdiParent = MainMenu
                frmAssessmentTrial.Show()
                frmAssessmentTrial.BringToFront()
            ElseIf e.KeyValue = Keys.Enter Then
                txtMaxMark.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtMaxMark_KeyDown(sender As Object, e As KeyEventArgs) Handles txtMaxMark.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' decimalTextBox filters the keystrokes, with the same settings for the order box and the max
    ''' mark box.
    ''' </summary>
    Private Sub txtOrder_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtOrder.KeyPress
        Try
            decimalTextBox(txtOrder, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtMaxMark_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMaxMark.KeyPress
        Try
            decimalTextBox(txtMaxMark, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' transFlg is True only between BeginTransaction and the commit or rollback, so the Catch
    ''' block rolls back only when a transaction is still open.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim sqlTrans As OleDbTransaction = Nothing
        Dim transFlg As Boolean = False
        Try
            ' Validation runs before the transaction opens, so its queries use the plain
            ' connection.
            If isValidSave() = True Then
                Cursor = Cursors.WaitCursor
                sqlTrans = conSchool.BeginTransaction
                transFlg = True

                save(sqlTrans)

                ' Enable relevant fields 
                uEnableControls(True, txtMaxMark, btnSave, btnDelete)
                If saveAborted Then
                    sqlTrans.Rollback()
                Else
                    sqlTrans.Commit()
                End If
                transFlg = False
                ' saveRefresh runs after the commit or rollback and reloads the grid from the
                ' database.
                saveRefresh()
                ' If the assessment order form is open, its term and trial lists are refreshed so
                ' they reflect the change.
                If Application.OpenForms.OfType(Of frmSetAssessmentOrder).Any Then
                    frmSetAssessmentOrder.fillTerm()
                    frmSetAssessmentOrder.fillTrial()
                    frmSetAssessmentOrder.txtOrder.Clear()
                End If
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If transFlg = True Then sqlTrans.Rollback()
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Try
            Cursor = Cursors.WaitCursor
            ' frmSelect is modal, so gSelectReturnId is read after the user closes it; the load is
            ' skipped when it is -1.
            selectCourseSubjectTrial()
            If gSelectReturnId <> -1 Then
                loadCourseSubjectTrial(gSelectReturnId)
                cboSection.Focus()
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            If isValidDelete() = True Then
                If uMsgBoxDelete(cnstFormCaption, " Course Subject Assessment") = True Then
                    Cursor = Cursors.WaitCursor
                    ' The delete runs without a transaction, and refreshForm then returns the form
                    ' to new mode.
                    delete()
                    refreshForm()
                    cboSection.Focus()
                    If Application.OpenForms.OfType(Of frmSetAssessmentOrder).Any Then
                        frmSetAssessmentOrder.fillTerm()
                        frmSetAssessmentOrder.fillTrial()
                        frmSetAssessmentOrder.txtOrder.Clear()
                    End If
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Course Subject Assessment")
        End Try
    End Sub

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
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Observer callback. On the &lt;TRIALASSESSMENT&gt; message the trial list is reloaded with
    ''' the same query as fillTrial, and the previous trial id, held in partId, is selected again so
    ''' the current choice survives the reload.
    ''' </summary>
    Public Sub update(wMsg As String, wParam As String, lParam As String, sendby As String) Implements IObserver.update
        Dim partId As Long
        Select Case wMsg
            Case "<TRIALASSESSMENT>"
                ioTrial = True
                partId = CLng(cboTrial.SelectedValue)
                cboTrial.DataSource = Nothing
                If cboTerm.SelectedValue <> -99999 Then
                    ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE USATrialMaster.AssessmentId=" & cboAssessment.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                Else
                    ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                End If
                cboTrial.SelectedValue = CInt(partId)
                ioTrial = False
        End Select
    End Sub

    ''' <summary>
    ''' Double-click and Enter both load the current grid row through loadCourseSubjectTrialList.
    ''' </summary>
    Private Sub gvCourseSubTrial_DoubleClick(sender As Object, e As EventArgs) Handles gvCourseSubTrial.DoubleClick
        Try
            ' Load records into fields before updating record
            loadCourseSubjectTrialList()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Draws Course, Subject, Term and Assessment as merged blocks. The value is written only when
    ''' it differs from the row above, and the bottom line only when the row below differs, is
    ''' empty, or does not exist. Example: courses A, A, B give text in rows 0 and 2 and a line
    ''' under rows 1 and 2 only.
    ''' </summary>
    Private Sub gvCourseSubTrial_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles gvCourseSubTrial.CellPainting
        Try
            If (e.ColumnIndex = cxCourse Or e.ColumnIndex = cxSubject Or e.ColumnIndex = cxTerm Or e.ColumnIndex = cxAssessment) AndAlso e.RowIndex <> -1 Then
                Using gridBrush As Brush = New SolidBrush(gvCourseSubTrial.GridColor),
                      backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                    Using gridLinePen As Pen = New Pen(gridBrush)

                        ' Erase the cell.
                        e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

                        ' Draw the grid lines (only the right and bottom lines;
                        ' DataGridView takes care of the others).
                        If (e.RowIndex <> gvCourseSubTrial.Rows.Count - 1) Then
                            If gvCourseSubTrial.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                                If gvCourseSubTrial.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                End If
                            Else
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                            End If
                        Else
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If

                        ' The right border is always drawn, so the columns stay separated.
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)


                        If e.Value IsNot Nothing Then
                            If e.RowIndex > 0 AndAlso gvCourseSubTrial.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() = e.Value.ToString() Then
                            Else
                                e.Graphics.DrawString(e.Value, e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                            End If
                        End If

                        ' Mark the event as handled, so the control's native paint logic is not executed.
                        e.Handled = True
                    End Using
                End Using
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Alternates white and light grey backgrounds by row parity for every column except the four
    ''' merged ones. Those keep the default back colour, so a merged block looks like a single cell.
    ''' Example: row 3 is odd and gets grey 224.
    ''' </summary>
    Private Sub gvCourseSubTrial_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles gvCourseSubTrial.CellFormatting
        Try
            If Not (e.ColumnIndex = cxCourse) And Not (e.ColumnIndex = cxSubject) And Not (e.ColumnIndex = cxTerm) And Not (e.ColumnIndex = cxAssessment) Then
                With gvCourseSubTrial
                    If e.RowIndex Mod 2 = 0 Then
                        e.CellStyle.BackColor = Color.White
                    Else
                        e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
                    End If

                End With
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub gvCourseSubTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles gvCourseSubTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' Load records into fields before updating
                loadCourseSubjectTrialList()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A part change refills subjects, assessments and trials, and reapplies the part 2 and 3 rules
    ''' for max mark and order.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboPart" Then
                If cboPart.SelectedValue <> Nothing Then
                    fillSubject()
                    fillAssessment()
                    fillTrial()
                    enableMaxMark()
                    enableOrder()

                    If cboPart.Enabled Then
                        cboPart.Focus()
                    Else
                        cboSubject.Focus()
                    End If

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Trials depend on both the assessment type and the term, so a change to either refills them.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboAssessment" Then
                If cboAssessment.SelectedValue <> Nothing Then
                    fillTrial()
                    cboAssessment.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboTerm" Then
                If cboTerm.SelectedValue <> Nothing Then
                    fillTrial()
                    cboTerm.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the checked list. With at least one id checked, the stored selection for the panel's
    ''' combo is replaced and the dependent combos are refilled. With none checked, the combo falls
    ''' back to -9999, whose tag lists every id, and any stored list is dropped.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            customOKk()
            If index > 0 Then
                If cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    customAdd(clscustomarray.Course, strarray)
                    fillPart()
                    fillSubject()
                    fillAssessment()
                ElseIf cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    customAdd(clscustomarray.Subject, strarray)
                    fillAssessment()
                End If
            Else
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    fillPart()
                    fillSubject()
                    fillAssessment()
                ElseIf cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    fillAssessment()
                End If
            End If
            If chkCustomSelectAll.Checked = True Then
                If cmbString = clscustomarray.Course Then
                    fillPart()
                    fillSubject()
                    fillAssessment()
                ElseIf cmbString = clscustomarray.Subject Then
                    fillAssessment()
                End If
            End If

            ' ctrl must still be the combo that opened the panel; the form is then unlocked and
            ' the permission checks are applied again.
            ctrl.Focus()
            pnlCustom.Visible = False
            uEnableControls(True, gvCourseSubTrial, cboSection, cboCourse, cboSubject, cboAssessment, cboTerm, cboTrial, txtMaxMark, btnSave, btnEdit, btnDelete)
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            enableMaxMark()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the panel and keeps the stored selection when one exists for this combo. If none was
    ''' ever stored, the combo goes back to -9999, so the custom entry is not left selected without
    ''' any ids.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False
        uEnableControls(True, gvCourseSubTrial, cboSection, cboCourse, cboSubject, cboAssessment, cboTerm, cboTrial, txtMaxMark, btnSave, btnEdit, btnDelete)
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)

        Dim chk As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item(0) = cmbString Then
                    chk = 1
                End If
            Next
        Else
            ctrl.SelectedValue = -9999
        End If
        If chk = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Course Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Course)
                End If
            ElseIf cmbString = clscustomarray.Subject Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Subject)
                End If
            End If
            ctrl.SelectedValue = -9999
        End If
        ' Cleared so that the next opening starts unchecked. This runs CheckedChanged with chkLod
        ' at 0, which also unchecks every list item.
        chkCustomSelectAll.Checked = False
        enableMaxMark()
    End Sub

    ''' <summary>
    ''' Checking or clearing the box sets every list item to match, unless chkLod is 1, which
    ''' lstCustom_ItemCheck sets while it brings the box in line with the items.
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
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps select-all in step with the list. ItemCheck fires before the state changes, so the
    ''' clicked item is judged by e.NewValue and the others by Checked. Any unchecked item clears
    ''' the box under chkLod, so the items keep their state; when every item would be checked, the
    ''' box is set.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For i As Integer = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    ' 0 is CheckState.Unchecked.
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
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

End Class
