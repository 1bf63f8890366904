' Maintains the links between courses, parts and subjects in USACourseSubject, and lists every
' link in a grid ordered by course, part and order. Section, course and part are picked in
' cascading combo boxes, and saving runs inside one OleDb transaction; for two configured parts,
' saving also adds an assessment row and one trial row per term. A record is loaded from a grid
' double-click or a selection dialog, which sets courseSubjectId and editMode for save and delete
' to use. A check-list panel picks several courses at once, kept in dsCustom and customCourseId.
Imports System.Data.OleDb

Public Class frmCourseSubject
    Implements IObserver
    ''' <summary>
    ''' Key of the record being worked on. It is set when a record is loaded and overwritten with
    ''' each new id during a save. delete, isExistSubject, isExistingCourseSubject and the
    ''' assessment methods use it as their filter.
    ''' </summary>
    Dim courseSubjectId As Long
    Dim coursePartId As Long
    ''' <summary>
    ''' Its Course property is the Name key for rows in dsCustom and the column expression in the
    ''' condition that customAdd builds.
    ''' </summary>
    Dim clscustomarray As New clsCustomArray
    ''' <summary>
    ''' Guard flag. While it is 1, chkCustomSelectAll_CheckedChanged leaves the list items alone, so
    ''' lstCustom_ItemCheck can untick select-all without unticking every item.
    ''' </summary>
    Dim chkLod As Integer
    ''' <summary>
    ''' Count of ticked items found by customOKk. customAdd joins exactly this many entries of
    ''' strarray.
    ''' </summary>
    Dim index As Integer
    ''' <summary>
    ''' Ids of the ticked custom items, with 51 slots as declared. customOKk re-dimensions it when
    ''' the list holds more items than that.
    ''' </summary>
    Dim strarray(50) As Integer
    ''' <summary>
    ''' Name key of the list shown in the custom panel. OK compares it with clscustomarray.Course,
    ''' and Cancel compares it with the names saved in dsCustom.
    ''' </summary>
    Dim cmbString As String
    ''' <summary>
    ''' One table with Name, Condition and Id columns, built by customok, that holds saved custom
    ''' selections. fillPart reads the Condition of its last row.
    ''' </summary>
    Private dsCustom As New DataSet
    ''' <summary>
    ''' Combo that opened the custom panel. OK and Cancel write values back to it and return focus
    ''' to it.
    ''' </summary>
    Dim ctrl As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Ids split from a saved Id column in dsCustom. listCheck uses them to pre-tick the matching
    ''' items.
    ''' </summary>
    Dim arrayId As Array
    Dim courseId As String
    ''' <summary>
    ''' Comma-separated course ids from the last custom selection, for example 4,8,9. getCourseId
    ''' copies it into cboCourse.Tag.
    ''' </summary>
    Dim customCourseId As String
    Dim showInReport As String
    ''' <summary>
    ''' True while an existing record is loaded. It makes save update instead of insert, and while
    ''' it is false isValidDelete refuses to delete.
    ''' </summary>
    Dim editMode As Boolean
    Const cnstFormCaption As String = "Course Subject"
    Const cnstGridMinRows As Byte = 25
#Region "Column Index Constant"
    ''' <summary>
    ''' These indexes must match the header order passed to uDgdfillHeader in initGrid. Columns 0 to
    ''' 5 hold keys and get zero width.
    ''' </summary>
    Const cxCourseSubId As Byte = 0
    Const cxCoursePartId As Byte = 1
    Const cxCourseId As Byte = 2
    Const cxSectionId As Byte = 3
    Const cxPartId As Byte = 4
    Const cxSubjectId As Byte = 5
    Const cxCourseName As Byte = 6
    Const cxPartName As Byte = 7
    Const cxSlOrder As Byte = 8
    Const cxSubjectCode As Byte = 9
    Const cxSubject As Byte = 10
    Const cxReportCard As Byte = 11
#End Region
#Region "Function"
    ''' <summary>
    ''' customok must create the table in dsCustom before refreshForm calls contentDelete, which
    ''' reads Tables(0). listLoad sets up the list columns before any custom panel is filled.
    ''' </summary>
    Private Sub init()
        initForm()
        Call customok()
        Call listLoad()
        Call refreshForm()
    End Sub
    Private Sub initForm()
        Call showTitleIcon(Me)
        Call initGrid()
    End Sub
    ''' <summary>
    ''' Course and part start empty because their WHERE 1=2 queries return no rows. They fill only
    ''' after a section and then a course are picked.
    ''' </summary>
    Private Sub initCombo()
        Call fillSection()
        Call fillEmptyCourse()
        Call fillEmptyPart()
        Call fillSubject()
    End Sub
    Private Sub fillSection()
        cboSection.DataSource = Nothing
        ' Sections are listed in SlOrder order.
        ucboFillBySort("SectionID", "Description", "Sections ", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
    End Sub
    Private Sub fillEmptyCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Lists the courses of the selected section in CourseOrder order. It passes different flags to
    ''' ucboFillBySort than fillEditCourse, which is the variant used when a record is loaded.
    ''' </summary>
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, True, True, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillEditCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillEmptyPart()
        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Fills the part list according to the kind of value the course combo holds.
    ''' </summary>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        ' Course rows start at item 2 elsewhere in this form, so a list of exactly two items holds
        ' no course and the part list is left empty.
        If cboCourse.Items.Count = 2 Then
            Call fillEmptyPart()
            Exit Sub
        End If
        ' For -9999, the list shows parts of every listed course, using the id list that
        ' getCourseId puts in Tag. DISTINCT keeps a part shared by several courses from appearing
        ' twice.
        If cboCourse.SelectedValue = -9999L Then
            Call getCourseId()
            ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE USACoursePart.CourseId in (" & cboCourse.Tag & ")", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        ElseIf cboCourse.SelectedValue = -9998L Then
            ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE " & dsCustom.Tables(0).Rows(dsCustom.Tables(0).Rows.Count - 1)("Condition"), cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        Else
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseId=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Lists subjects whose status is not 'T'. update repeats this same query when it is notified.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE SubjectStatus <>'T'", cboSubject, conSchool, False, False, True, False, False, 2, "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Returns the form to new-entry mode. It hides the custom panel, re-enables controls, reloads
    ''' combos and grid, and drops the saved custom course selection. Save and delete are then set
    ''' again from permissions, because uEnableControls switched them on.
    ''' </summary>
    Private Sub refreshForm()
        editMode = changeMode(Me, cnstFormCaption, False)
        pnlCustom.Visible = False
        Call uEnableControls(True, cboSection, cboPart, cboSubject, txtOrder, chkShowRptCard, btnSave, btnEdit, btnDelete, dgvCourseSubject)
        chkShowRptCard.Checked = True
        Call initCombo()
        Call fillGrid()
        txtOrder.Text = ""
        cboSection.Select()
        Call contentDelete(clscustomarray.Course)
        cboSection.Enabled = True
        cboCourse.Enabled = True
        cboPart.Enabled = True
        cboSubject.Enabled = True
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub
    ''' <summary>
    ''' Fills txtOrder with what getNewId returns for SlOrder over the subjects of every part of the
    ''' selected course. The suggestion therefore depends on the course, not on the part.
    ''' </summary>
    Private Sub getslOrder()
        Dim srder As Integer
        srder = getNewId("USACourseSubject.SlOrder", "USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                   WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, Nothing, Nothing)
        txtOrder.Text = srder
    End Sub
    ''' <summary>
    ''' Writes the target course ids into cboCourse.Tag as a comma list for IN clauses in fillPart
    ''' and save. With course ids 4, 5 and 8 at items 2 to 4, -9999 gives 4,5,8. -9998 copies
    ''' customCourseId, and any other value gives that single id.
    ''' </summary>
    Private Sub getCourseId()
        cboCourse.Tag = ""
        If cboCourse.SelectedValue = -9999L Then
            For i = 2 To cboCourse.Items.Count - 1
                If i = 2 Then
                    Dim v = DirectCast(cboCourse.Items(i), DataRowView)
                    cboCourse.Tag = v("Id").ToString()
                Else
                    Dim v = DirectCast(cboCourse.Items(i), DataRowView)
                    cboCourse.Tag += "," & v("Id").ToString()
                End If
            Next
        ElseIf cboCourse.SelectedValue = -9998L Then
            cboCourse.Tag = customCourseId
        Else
            cboCourse.Tag = cboCourse.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Checks stop at the first failure, show a message and focus the control concerned. A combo
    ''' value of -99999 is rejected. The course combo itself is not checked here.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If cboSection.SelectedValue = -99999L Then
            Call uMsgE(" Select Section")
            cboSection.Focus()
            Return False
        ElseIf cboPart.SelectedValue = -99999L Then
            Call uMsgE(" Select Part")
            cboPart.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999L Then
            Call uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtOrder.Text) Then
            Call uMsgE(" Enter Order")
            txtOrder.Focus()
            Return False
        ElseIf isExistSubject() Then
            Call uMsgE(" Subject already added to the Course")
            cboSubject.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Looks for the same subject under any part of the selected course. In edit mode the loaded
    ''' record is excluded with CourseSubjectId&lt;&gt;. With no match, ExecuteScalar gives Nothing,
    ''' which does not equal 1, so the result is False.
    ''' </summary>
    Private Function isExistSubject() As Boolean
        Dim SQL As String
        Dim strWhereClause As String
        Dim cmdDuplication As New OleDbCommand
        If cboCourse.SelectedValue <> -9999L And cboCourse.SelectedValue <> -9998L Then
            If editMode Then
                strWhereClause = " AND USACourseSubject.CourseSubjectId<>" & courseSubjectId
            Else
                strWhereClause = " AND 1=1"
            End If
            SQL = "SELECT 1 From USACoursePart INNER Join USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                  Where USACoursePart.CourseId = " & cboCourse.SelectedValue & " and SubjectId=" & cboSubject.SelectedValue & strWhereClause
            cmdDuplication = New OleDbCommand(SQL, conSchool)
            If cmdDuplication.ExecuteScalar = 1 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Loads every course-subject link together with its course id. save can then filter it in
    ''' memory with DataTable.Select instead of querying once per course.
    ''' </summary>
    Private Function getCourseSubject(tranObj As OleDbTransaction) As DataTable
        Dim tmptble As New DataTable
        tmptble = getDataTable("Select USACourseSubject.CourseSubjectId, USACourseSubject.CoursePartId, USACourseSubject.SubjectId, USACoursePart.CourseId
                  FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId", conSchool, tranObj)
        Return tmptble
    End Function
    ''' <summary>
    ''' Resolves the target courses and finds each course's USACoursePart row for the chosen part.
    ''' In new mode it either refreshes an existing link or inserts a new one for each course. In
    ''' edit mode it rewrites the loaded record. If no target course has the chosen part, nothing is
    ''' written.
    ''' </summary>
    Private Sub save(tranObj As OleDbTransaction)
        Dim dt As New DataTable
        Dim dtCourseSubject As New DataTable
        Dim dr() As DataRow
        Dim Hash As Hashtable
        Dim count As Integer = 0
        Call getCourseId()
        dt = getDataTable("SELECT USACoursePart.CoursePartId, USACoursePart.CourseId, USAPartMaster.PartId
                  FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId", conSchool, tranObj)
        ' With Tag 4,8 and part 2, the filter is CourseId in (4,8) and PartId=2, which returns one
        ' row per course that owns that part.
        dr = dt.Select("CourseId in (" & cboCourse.Tag & ") and PartId=" & cboPart.SelectedValue)
        dtCourseSubject = getCourseSubject(tranObj)
        If dr.Count > 0 Then
            If Not editMode Then
                For i = 0 To dr.Count - 1
                    Dim drd() As DataRow
                    ' Checks whether this course already has the subject under any of its parts.
                    drd = dtCourseSubject.Select("CourseId=" & dr(i)("CourseId") & " and SubjectId=" & cboSubject.SelectedValue)
                    If drd.Count > 0 Then
                        ' For multi-course values, an existing link is updated rather than
                        ' rejected. One save can therefore apply a new order and report-card flag
                        ' across many courses.
                        If cboCourse.SelectedValue = -9998L Or cboCourse.SelectedValue = -9999L Then
                            Hash = New Hashtable()
                            Hash.Add("SlOrder", strSQL(txtOrder.Text))
                            Hash.Add("ReportCardSubject", IIf(chkShowRptCard.Checked, "'Y'", "'N'"))
                            ' count stays 0, so the first matching link row is the one that gets
                            ' updated.
                            Call saveRecords("USACourseSubject", Hash, "CourseSubjectId=" & drd(count)("CourseSubjectId"), conSchool, tranObj)
                        Else
                            ' Exit Sub returns to btnSave_Click, which still commits the
                            ' transaction and calls saveRefresh.
                            Call uMsgE("Subject already added to the Course")
                            Exit Sub
                        End If
                    Else
                        Hash = New Hashtable()
                        ' courseSubjectId takes the new key so that saveSubjectAssessment, called
                        ' below, links its row to this record.
                        courseSubjectId = getNewUnreservedId("CourseSubjectId", "USACourseSubject", conSchool, tranObj)
                        Hash.Add("CourseSubjectId", courseSubjectId)
                        Hash.Add("CoursePartId", dr(i)("CoursePartId"))
                        Hash.Add("SubjectId", cboSubject.SelectedValue)
                        ' Val turns the order text into a number, so "3" becomes 3. isValidSave
                        ' has already rejected blank text.
                        Hash.Add("SlOrder", Val(txtOrder.Text))
                        ' The flag is passed already quoted, like the other string values placed
                        ' in these hashtables.
                        Hash.Add("ReportCardSubject", IIf(chkShowRptCard.Checked, "'Y'", "'N'"))
                        Call saveRecords("USACourseSubject", Hash, "", conSchool, tranObj)
                        ' Only parts gcnstPart2Id and gcnstPart3Id get an assessment row and trial
                        ' rows.
                        If cboPart.SelectedValue = gcnstPart2Id Or cboPart.SelectedValue = gcnstPart3Id Then
                            saveSubjectAssessment(tranObj)
                        End If
                    End If
                Next
            Else
                ' Edit mode rewrites the loaded record under courseSubjectId. It points the record
                ' at the course part of the first matched row.
                Hash = New Hashtable()
                Hash.Add("CoursePartId", dr(0)("CoursePartId"))
                Hash.Add("SubjectId", cboSubject.SelectedValue)
                Hash.Add("SlOrder", Val(txtOrder.Text))
                Hash.Add("ReportCardSubject", IIf(chkShowRptCard.Checked, "'Y'", "'N'"))
                Call saveRecords("USACourseSubject", Hash, "CourseSubjectId=" & courseSubjectId, conSchool, tranObj)
                If cboPart.SelectedValue = gcnstPart2Id Or cboPart.SelectedValue = gcnstPart3Id Then
                    ' isExistInAssessment returns True when no assessment row exists yet, so the
                    ' assessment is added at most once per record.
                    If isExistInAssessment(tranObj) Then
                        saveSubjectAssessment(tranObj)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when USACourseSubjectAssessment has no row for courseSubjectId, and False when
    ''' at least one exists.
    ''' </summary>
    Private Function isExistInAssessment(tranObj As OleDbTransaction) As Boolean
        Dim SQL As String = "SELECT USACourseSubjectAssessment.CourseSubjectId FROM USACourseSubjectAssessment where CourseSubjectId=" & courseSubjectId
        Dim tmpTable As New DataTable
        tmpTable = getDataTable(SQL, conSchool, tranObj)
        If tmpTable.Rows.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Inserts one assessment row for courseSubjectId, with gcnstCoScholasticId, weight 0, order 1
    ''' and promotion 'N', then creates its trial rows. courseSubjectId must already hold the key of
    ''' the record being saved.
    ''' </summary>
    Private Sub saveSubjectAssessment(tranObj As OleDbTransaction)
        Dim courseSubjectAssessmentId As Integer
        Dim Hash As Hashtable = New Hashtable()
        courseSubjectAssessmentId = getNewUnreservedId("CourseSubjectAssessmentId", "USACourseSubjectAssessment", conSchool, tranObj)
        Hash.Add("CourseSubjectAssessmentId", courseSubjectAssessmentId)
        Hash.Add("CourseSubjectId", courseSubjectId)
        Hash.Add("AssessmentId", gcnstCoScholasticId)
        Hash.Add("Weightage", 0)
        Hash.Add("AssessmentOrder", 1)
        Hash.Add("ConsiderPromotion", "'N'")
        Call saveRecords("USACourseSubjectAssessment", Hash, "", conSchool, tranObj)
        Call saveCourseSubjectTrial(courseSubjectAssessmentId, tranObj)
    End Sub
    ''' <summary>
    ''' Adds one trial row per term in USATermMaster. Every row points at the same trial and has
    ''' MaxMark 0, and TrialOrder follows the order the term rows come back in. Three terms give
    ''' rows with TrialOrder 1, 2 and 3.
    ''' </summary>
    Private Sub saveCourseSubjectTrial(courseSubAssId As Integer, tranObj As OleDbTransaction)
        Dim Hash As Hashtable = New Hashtable()
        Dim courseSubjectTrialId As Integer
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATermMaster.TermId,USATermMaster.TermOrder FROM USATermMaster", conSchool, tranObj)
        ' The trial is resolved once, before the loop, so every term row shares the same TrialId.
        Dim trialId As Integer = getTrialId(tranObj)
        For i = 0 To dt.Rows.Count - 1
            Hash = New Hashtable()
            courseSubjectTrialId = getNewUnreservedId("CourseSubjectTrialId", "USACourseSubjectTrial", conSchool, tranObj)
            Hash.Add("CourseSubjectTrialId", courseSubjectTrialId)
            Hash.Add("CourseSubjectAssessmentId", courseSubAssId)
            Hash.Add("TermId", dt(i)("TermId"))
            Hash.Add("TrialId", trialId)
            Hash.Add("TrialOrder", i + 1)
            Hash.Add("MaxMark", 0)
            Call saveRecords("USACourseSubjectTrial", Hash, "", conSchool, tranObj)
        Next
    End Sub
    ''' <summary>
    ''' Finds the trial whose name equals the subject's display text and creates it when none
    ''' exists. Each subject name therefore maps to one trial that is shared by every course using
    ''' it.
    ''' </summary>
    Private Function getTrialId(tranObj As OleDbTransaction) As Integer
        Dim trialId As Integer
        Dim tmpTable As New DataTable
        tmpTable = getDataTable("SELECT TrialId,TrialName FROM USATrialMaster Where TrialName=" & strSQL(cboSubject.Text), conSchool, tranObj)
        If tmpTable.Rows.Count > 0 Then
            getTrialId = tmpTable.Rows(0)("TrialId")
        Else
            Dim Hash As Hashtable = New Hashtable()
            trialId = getNewUnreservedId("TrialId", "USATrialMaster", conSchool, tranObj)
            Hash.Add("TrialId", trialId)
            ' The name is stored through strSQL, the same form the lookup above compares against.
            Hash.Add("TrialName", strSQL(cboSubject.Text))
            Call saveRecords("USATrialMaster", Hash, "", conSchool, tranObj)
            getTrialId = trialId
        End If
    End Function
    ''' <summary>
    ''' Prepares for another entry on the same course. It clears the subject, reloads the course
    ''' list and restores its value, then suggests a new order. Section and part stay as they were,
    ''' so several subjects can be added one after another.
    ''' </summary>
    Private Sub saveRefresh()
        pnlCustom.Visible = False
        Call uEnableControls(True, cboSection, cboPart, cboSubject, txtOrder, chkShowRptCard, btnSave, btnEdit, btnDelete, dgvCourseSubject)
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        chkShowRptCard.Checked = True
        cboSubject.SelectedValue = -99999
        ' The value is kept here because fillCourse clears and rebinds the combo, which drops the
        ' selection.
        Dim courseSubId As Integer = cboCourse.SelectedValue
        Call fillCourse()
        cboCourse.SelectedValue = courseSubId
        If cboCourse.SelectedValue <> -9998L And cboCourse.SelectedValue <> -9999L Then
            Call getslOrder()
        Else
            txtOrder.Text = ""
        End If
        cboSubject.Focus()
        Call fillGrid()
        ' Saving always ends in new-entry mode, even after an edit.
        editMode = changeMode(Me, cnstFormCaption, False)
        cboSection.Enabled = True
        cboCourse.Enabled = True
        cboPart.Enabled = True
        cboSubject.Enabled = True
    End Sub
    ''' <summary>
    ''' Columns 0 to 5 get zero width, so the keys stay readable by loadCourseSubjects and
    ''' getFocusonCourse without being shown. Sorting is turned off because the merged painting
    ''' compares each row with its neighbours in query order.
    ''' </summary>
    Private Sub initGrid()
        uDgdfillHeader(dgvCourseSubject, "CourseSubjectId", "CoursePartId", "CourseID", "SectionID", "PartId", "SubjectId", "Course", "Part", "Order", "Code", "Subject", "Report Card")
        uDgdSetColumnWidthAuto(dgvCourseSubject, 0, 0, 0, 0, 0, 0, 0.8, 1.5, 0.5, 0.5, 1.5, 0.8)
        udgdColumnAlign(dgvCourseSubject, DataGridViewContentAlignment.MiddleLeft, New Integer() {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11})
        udgdColumnNotSortable(dgvCourseSubject, New Integer() {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11})
        ' This second alignment call overrides column 8 only, centring the order numbers.
        udgdColumnAlign(dgvCourseSubject, DataGridViewContentAlignment.MiddleCenter, New Integer() {8})
        With dgvCourseSubject
            .Columns(cxCourseName).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Columns(cxCourseName).ReadOnly = True
            .Columns(cxPartName).ReadOnly = True
            .Columns(cxSlOrder).ReadOnly = True
            .Columns(cxSubjectCode).ReadOnly = True
            .Columns(cxSubject).ReadOnly = True
            .Columns(cxReportCard).ReadOnly = True
        End With
    End Sub
    ''' <summary>
    ''' Clears the grid and pre-adds 25 blank rows so it shows at least that many. The ORDER BY
    ''' keeps equal course and part names next to each other, which the cell painting relies on.
    ''' </summary>
    Private Sub fillGrid()
        Dim tmpTable As DataTable
        tmpTable = New DataTable
        ' Switch turns Y and N into Yes and No. loadCourseSubjects compares the grid text against
        ' "Yes".
        tmpTable = getDataTable("SELECT USACourseSubject.CourseSubjectId, USACourseSubject.CoursePartId, USACourseSubject.SubjectId, 
                  USACourseSubject.SlOrder,Switch(ReportCardSubject ='Y','Yes',ReportCardSubject ='N','No' ) AS ReportCard, USASubjectMaster.SubjectName, 
                  USASubjectMaster.SubjectCode, Courses.SectionID, Courses.CourseID, USAPartMaster.PartId, 
                  USAPartMaster.PartName+' '+USAPartMaster.Description as Part, Courses.Description as CourseName
                  FROM USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) 
                  INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                  ORDER BY Courses.CourseOrder, USAPartMaster.PartOrder, USACourseSubject.SlOrder, USASubjectMaster.SubjectName", conSchool, Nothing)
        With dgvCourseSubject
            .Rows.Clear()
            .Rows.Add(25)
            For i = 0 To tmpTable.Rows.Count - 1
                ' Rows past the pre-added 25 are appended one at a time, so 30 results add 5 rows.
                If i >= .Rows.Count Then
                    .Rows.Add()
                End If
                .Rows(i).Cells(cxCourseSubId).Value = tmpTable.Rows(i)("CourseSubjectId")
                .Rows(i).Cells(cxCoursePartId).Value = tmpTable.Rows(i)("CoursePartId")
                .Rows(i).Cells(cxCourseId).Value = tmpTable.Rows(i)("CourseID")
                .Rows(i).Cells(cxSectionId).Value = tmpTable.Rows(i)("SectionID")
                .Rows(i).Cells(cxPartId).Value = tmpTable.Rows(i)("PartId")
                .Rows(i).Cells(cxSubjectId).Value = tmpTable.Rows(i)("SubjectId")
                .Rows(i).Cells(cxCourseName).Value = tmpTable.Rows(i)("CourseName")
                .Rows(i).Cells(cxPartName).Value = tmpTable.Rows(i)("Part")
                .Rows(i).Cells(cxSlOrder).Value = tmpTable.Rows(i)("SlOrder")
                .Rows(i).Cells(cxSubjectCode).Value = tmpTable.Rows(i)("SubjectCode")
                .Rows(i).Cells(cxSubject).Value = tmpTable.Rows(i)("SubjectName")
                .Rows(i).Cells(cxReportCard).Value = tmpTable.Rows(i)("ReportCard")
            Next
            tmpTable.Dispose()
        End With
    End Sub
    ''' <summary>
    ''' Loads the double-clicked row into the editors. Padding rows hold Nothing, which compares
    ''' equal to 0 under VB's rules, so those rows are ignored.
    ''' </summary>
    Private Sub loadCourseSubjects()
        If Not dgvCourseSubject.CurrentRow.Cells(cxCourseSubId).Value = 0 Then
            courseSubjectId = dgvCourseSubject.CurrentRow.Cells(cxCourseSubId).Value
            coursePartId = dgvCourseSubject.CurrentRow.Cells(cxCoursePartId).Value
            cboSection.SelectedValue = dgvCourseSubject.CurrentRow.Cells(cxSectionId).Value
            ' The order matters here. fillEditCourse filters by cboSection.SelectedValue, and
            ' fillEditPart filters by cboCourse.SelectedValue, so each value must be set before
            ' the next fill runs.
            Call fillEditCourse()
            cboCourse.SelectedValue = dgvCourseSubject.CurrentRow.Cells(cxCourseId).Value
            Call fillEditPart()
            cboPart.SelectedValue = dgvCourseSubject.CurrentRow.Cells(cxPartId).Value
            cboSubject.SelectedValue = dgvCourseSubject.CurrentRow.Cells(cxSubjectId).Value
            txtOrder.Text = dgvCourseSubject.CurrentRow.Cells(cxSlOrder).Value
            showInReport = dgvCourseSubject.CurrentRow.Cells(cxReportCard).Value
            If showInReport = "Yes" Then
                chkShowRptCard.Checked = True
            Else
                chkShowRptCard.Checked = False
            End If
            editMode = changeMode(Me, cnstFormCaption, True)
            ' Once the record has an assessment, course, part and subject are locked and only
            ' order and the report flag can change.
            If isExistingCourseSubject("USACourseSubjectAssessment") Then
                cboCourse.Enabled = False
                cboPart.Enabled = False
                cboSubject.Enabled = False
                txtOrder.Focus()
            Else
                cboSection.Enabled = True
                cboCourse.Enabled = True
                cboPart.Enabled = True
                cboSubject.Enabled = True
                cboCourse.Focus()
            End If
            ' Section ends up disabled in both branches.
            cboSection.Enabled = False
            ' While editing, Save follows the edit permission instead of the save permission.
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub
    ''' <summary>
    ''' Opens the shared frmSelect dialog over the same joins as fillGrid, with four visible
    ''' columns. btnEdit_Click loads a record only when gSelectReturnId is not -1.
    ''' </summary>
    Private Sub selectCourseSubject()
        With frmSelect
            .LoadSelectDet("USACourseSubject.CourseSubjectId", "Courses.Description", " USAPartMaster.PartName+' '+USAPartMaster.Description", "USASubjectMaster.SubjectName", "Switch(ReportCardSubject ='Y','Yes',ReportCardSubject ='N','No')", "''", "''", "''", "''", "''", "''")
            .currTable = " USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId"
            .currOrderBy = "Courses.CourseOrder, USAPartMaster.PartOrder,USASubjectMaster.SubjectName"
            .IsExtendedSearch = True
            ' The dialog is placed at fixed offsets from the form's position and sized to match
            ' the grid.
            .currLeft = Me.Location.X + 13
            .currTop = Me.Location.Y + 173
            .currConn = conSchool
            .currWhere = "1=1 "
            .currFormHW(dgvCourseSubject.Height, dgvCourseSubject.Width)
            .currCapName1 = "Course"
            .currCapName2 = "Part"
            .currCapName3 = "Subject"
            .currCapName4 = "Report Card"
            .currColWidth(3, 3, 3, 3, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' Works like loadCourseSubjects but reads the record by id from the database.
    ''' ReportCardSubject therefore arrives as Y or N, not as the grid's Yes or No text.
    ''' </summary>
    Private Sub loadCourseSubjectDetails(ByVal id As Long)
        Dim tmpTable As DataTable
        tmpTable = New DataTable
        Dim SQL As String = "SELECT USACourseSubject.CourseSubjectId, USACourseSubject.CoursePartId, USACourseSubject.SubjectId, 
                  USACourseSubject.SlOrder,ReportCardSubject, Courses.SectionID, Courses.CourseID, USAPartMaster.PartId             
                  FROM USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) 
                  INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId =USACourseSubject.SubjectId
                  WHERE USACourseSubject.CourseSubjectId=" & id
        tmpTable = getDataTable(SQL, Nothing, Nothing)
        With tmpTable
            If tmpTable.Rows.Count > 0 Then
                courseSubjectId = tmpTable.Rows(0)("CourseSubjectId")
                coursePartId = tmpTable.Rows(0)("CoursePartId")
                cboSection.SelectedValue = tmpTable.Rows(0)("SectionID")
                Call fillEditCourse()
                cboCourse.SelectedValue = tmpTable.Rows(0)("CourseID")
                Call fillEditPart()
                cboPart.SelectedValue = tmpTable.Rows(0)("PartId")
                cboSubject.SelectedValue = tmpTable.Rows(0)("SubjectId")
                txtOrder.Text = tmpTable.Rows(0)("SlOrder")
                showInReport = tmpTable.Rows(0)("ReportCardSubject")
                If showInReport = "Y" Then
                    chkShowRptCard.Checked = True
                Else
                    chkShowRptCard.Checked = False
                End If
                editMode = changeMode(Me, cnstFormCaption, True)
                If isExistingCourseSubject("USACourseSubjectAssessment") Then
                    cboCourse.Enabled = False
                    cboPart.Enabled = False
                    cboSubject.Enabled = False
                    txtOrder.Focus()
                Else
                    cboSection.Enabled = True
                    cboCourse.Enabled = True
                    cboPart.Enabled = True
                    cboSubject.Enabled = True
                    cboCourse.Focus()
                End If
                cboSection.Enabled = False
                btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Appends CourseSubjectId=courseSubjectId to the optional where clause. With
    ''' USACourseSubjectAssessment and the default clause, an id of 12 gives SELECT 1 FROM
    ''' USACourseSubjectAssessment Where 1=1 AND CourseSubjectId=12.
    ''' </summary>
    Private Function isExistingCourseSubject(ByVal strTableName As String, Optional ByVal strWhereClause As String = "1=1") As Boolean
        Dim SQL As String
        Dim cmdDuplication As New OleDbCommand
        strWhereClause = strWhereClause & " AND CourseSubjectId=" & courseSubjectId
        SQL = "SELECT 1 FROM " & strTableName & " Where " & strWhereClause
        cmdDuplication = New OleDbCommand(SQL, conSchool)
        If cmdDuplication.ExecuteScalar = 1 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lists the parts of the loaded record's course and then disables the part combo. Callers may
    ''' enable it again afterwards.
    ''' </summary>
    Private Sub fillEditPart()
        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", "PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        cboPart.Enabled = False
    End Sub
    ''' <summary>
    ''' Only a loaded record can be deleted. Any id of 100 or less except -1 is refused, so 57 is
    ''' refused while 150 and -1 pass.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If Not editMode Then
            Call uMsgD("in 'New' Mode")
            Return False
        ElseIf courseSubjectId <> -1 And courseSubjectId <= 100 Then
            Call uMsgE("Deletion is not possible for predefined Course Subject")
            cboSection.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Deletes children before the parent: trial rows by id, then the assessment rows, then the
    ''' link, all in the caller's transaction. Part gcnstPart1Id skips the child lookup. Assessments
    ''' are removed only when getAssAndTrialId finds at least one trial row through its inner joins.
    ''' </summary>
    Private Sub delete(tranObj As OleDbTransaction)
        Dim dtCourseSubAss As New DataTable
        If cboPart.SelectedValue <> gcnstPart1Id Then
            dtCourseSubAss = getAssAndTrialId(tranObj)
            If dtCourseSubAss.Rows.Count > 0 Then
                For i = 0 To dtCourseSubAss.Rows.Count - 1
                    Call deleteRecords("USACourseSubjectTrial", "CourseSubjectTrialId=" & dtCourseSubAss.Rows(i)("CourseSubjectTrialId"), conSchool, tranObj)
                Next
                Call deleteRecords("USACourseSubjectAssessment", "CourseSubjectId=" & courseSubjectId, conSchool, tranObj)
            End If
        End If
        Call deleteRecords("USACourseSubject", "CourseSubjectId=" & courseSubjectId, conSchool, tranObj)
    End Sub
    ''' <summary>
    ''' Selects the first grid row of the given course and scrolls it to the top, so its existing
    ''' subjects are in view. Padding rows hold Nothing and are skipped.
    ''' </summary>
    Private Sub getFocusonCourse(ByVal courseId As Integer)
        Dim courseid1 As Integer = courseId
        Dim rowIndex As Integer = -1
        For Each row As DataGridViewRow In dgvCourseSubject.Rows
            If row.Cells(cxCourseId).Value IsNot Nothing Then
                If CInt(row.Cells(cxCourseId).Value).Equals(courseid1) Then
                    rowIndex = row.Index
                    Exit For
                End If
            End If
        Next
        If rowIndex <> -1 Then
            dgvCourseSubject.Rows(rowIndex).Cells(cxCourseName).Selected = True
            dgvCourseSubject.Select()
            dgvCourseSubject.FirstDisplayedScrollingRowIndex = dgvCourseSubject.SelectedRows(0).Index
        End If
    End Sub
    ''' <summary>
    ''' Returns one row per trial of each assessment of courseSubjectId. Because of the inner joins,
    ''' a record whose assessment has no trial gives no rows.
    ''' </summary>
    Private Function getAssAndTrialId(tranObj As OleDbTransaction) As DataTable
        Dim tmptbl As New DataTable
        tmptbl = getDataTable("SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubject.CourseSubjectId,TrialId
                      FROM (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                      ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                      INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId where USACourseSubject.CourseSubjectId=" & courseSubjectId, conSchool, tranObj)
        Return tmptbl
    End Function
#End Region
#Region "Form Control"
    Private Sub frmCourseSubject_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Call init()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Acts only when the user is on cboSection, so value changes made by code during loading or
    ''' refresh do not reload the course list. The part list is rebuilt to match the new course
    ''' list.
    ''' </summary>
    Private Sub cboSection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSection" Then
                    If cboSection.SelectedValue <> Nothing AndAlso cboSection.SelectedValue <> -99999L Then
                        cboCourse.DataSource = Nothing
                        Call fillCourse()
                        Call fillPart()
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same user-only guard as the section handler. -9998 opens the custom panel with the
    ''' saved selection ticked, and other values hide the panel and drop that selection. The order
    ''' suggestion and grid scrolling run only for a single course.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        ' For -9998 the part list is filled later, when btnCustomOK_Click calls
                        ' fillPart. -99999 is left out here and empties the list further down.
                        If cboCourse.SelectedValue <> -9998L AndAlso cboCourse.SelectedValue <> -99999L Then
                            Call fillPart()
                            chkCustomSelectAll.Checked = False
                        End If
                        ctrl = cboCourse
                        If cboCourse.SelectedValue = -9998L Then
                            Call listCheck(clscustomarray.Course, cboCourse)
                            Call showSelectCustom(cboCourse)
                            cmbString = clscustomarray.Course
                            cboCourse.Focus()
                        Else
                            ' Clears the ids left over from the last panel, so a later listCheck
                            ' does not tick stale items.
                            If Not IsNothing(arrayId) Then
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If
                            pnlCustom.Visible = False
                            Call uEnableControls(True, cboSection, cboPart, cboSubject, txtOrder, chkShowRptCard, btnSave, btnEdit, btnDelete, dgvCourseSubject)
                            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                            If editMode Then
                                cboSection.Enabled = False
                            Else
                                cboSection.Enabled = True
                            End If
                            Call contentDelete(clscustomarray.Course)
                            cboCourse.Focus()
                        End If
                        If cboCourse.SelectedValue = -99999L Then
                            Call fillEmptyPart()
                            chkCustomSelectAll.Checked = False
                        End If
                        If cboCourse.SelectedValue <> -9999L And cboCourse.SelectedValue <> -9998L Then
                            Call getslOrder()
                        Else
                            txtOrder.Text = ""
                        End If
                        If cboCourse.SelectedValue <> -9998L And cboCourse.SelectedValue <> -9999L Then
                            Call getFocusonCourse(cboCourse.SelectedValue)
                        End If
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Validation runs before the transaction opens. isTransaction tells the error path whether a
    ''' rollback is still needed, and saveRefresh runs only after a successful commit.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim tranObj As OleDbTransaction
        Dim isTransaction As Boolean = False
        Try
            If isValidSave() Then
                Me.Cursor = Cursors.WaitCursor
                tranObj = conSchool.BeginTransaction()
                isTransaction = True
                Call save(tranObj)
                tranObj.Commit()
                isTransaction = False
                Call saveRefresh()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If isTransaction Then
                tranObj.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Call selectCourseSubject()
            ' A result of -1 leaves the form unchanged.
            If gSelectReturnId <> -1 Then
                Call loadCourseSubjectDetails(gSelectReturnId)
                cboSection.Focus()
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Validation and the confirmation prompt both come before the transaction. After the commit,
    ''' refreshForm returns the form to new-entry mode.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDbTransaction
        Dim isTransaction As Boolean = False
        Try
            If isValidDelete() Then
                If uMsgBoxDelete(cnstFormCaption, " Course Subject") Then
                    Me.Cursor = Cursors.WaitCursor
                    tranObj = conSchool.BeginTransaction()
                    isTransaction = True
                    Call delete(tranObj)
                    tranObj.Commit()
                    isTransaction = False
                    Call refreshForm()
                    cboSection.Focus()
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            If isTransaction Then
                tranObj.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, cnstFormCaption)
        End Try
    End Sub
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Call refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Call Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtOrder_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtOrder.KeyPress
        Try
            Call decimalTextBox(sender, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Pressing Enter moves focus through section, course, part, subject, order and report flag,
    ''' and then to Save.
    ''' </summary>
    Private Sub cboSection_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSection.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboCourse.Focus()
        End If
    End Sub
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboPart.Focus()
        End If
    End Sub
    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub
    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            ' F12 opens frmSubject inside the main MDI window. update reloads the subject list
            ' when it receives the <SUBJECT> message.
            If e.KeyCode = Keys.F12 Then
                frmSubject.MdiParent = MainMenu
                frmSubject.Show()
                frmSubject.BringToFront()
            ElseIf e.KeyValue = Keys.Enter Then
                txtOrder.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtOrder_KeyDown(sender As Object, e As KeyEventArgs) Handles txtOrder.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkShowRptCard.Focus()
        End If
    End Sub
    Private Sub chkShowRptCard_KeyDown(sender As Object, e As KeyEventArgs) Handles chkShowRptCard.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSave.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Double-click is the only way a grid row enters edit mode. loadCourseSubjects ignores padding
    ''' rows.
    ''' </summary>
    Private Sub dgvCourseSubject_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCourseSubject.CellDoubleClick
        Try
            loadCourseSubjects()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Visually merges repeated Course and Part values. A cell's text is drawn only when it differs
    ''' from the row above. Its bottom line is drawn only when the row below differs, is blank or
    ''' does not exist, so three rows of one course show the name once, with a line under the third.
    ''' </summary>
    Private Sub dgvCourseSubject_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvCourseSubject.CellPainting
        Dim cellText As String
        If (e.ColumnIndex = cxCourseName Or e.ColumnIndex = cxPartName) AndAlso e.RowIndex <> -1 Then
            Using gridBrush As Brush = New SolidBrush(dgvCourseSubject.GridColor)
                Using backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                    Using gridLinePen As Pen = New Pen(gridBrush)
                        ' Erase the cell.
                        e.Graphics.FillRectangle(backColorBrush, e.CellBounds)
                        ' Draw the grid lines (only the bottom line
                        ' and right line, to avoid drawing the line
                        ' between contiguous cells with the same
                        ' content twice and to avoid drawing lines
                        ' along the top and left of the grid).
                        If e.RowIndex <> dgvCourseSubject.Rows.Count - 1 Then
                            If dgvCourseSubject.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                                If dgvCourseSubject.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                End If
                            Else
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                            End If
                        Else
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)
                        ' Draw the text content of the cell, ignoring alignment.
                        If e.Value IsNot Nothing Then
                            ' Row 0 always draws its text. OrElse keeps the code from reading row
                            ' -1.
                            If e.RowIndex <= 0 OrElse dgvCourseSubject.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                                cellText = CType(e.Value, String)
                                e.Graphics.DrawString(cellText, e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                            End If
                        End If
                        ' Handled stops the grid from painting its default content over the custom
                        ' drawing.
                        e.Handled = True
                    End Using
                End Using
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Gives alternating white and grey backgrounds, so row 0 is white and row 1 is grey. The two
    ''' merged columns keep their default colour so a merged block looks continuous.
    ''' </summary>
    Private Sub dgvCourseSubject_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvCourseSubject.CellFormatting
        If e.ColumnIndex <> cxCourseName And e.ColumnIndex <> cxPartName Then
            With dgvCourseSubject
                If e.RowIndex Mod 2 = 0 Then
                    e.CellStyle.BackColor = Color.White
                Else
                    e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Ticks or unticks every list item when the user toggles select-all. It is skipped while
    ''' chkLod is 1, so lstCustom_ItemCheck can clear the box without wiping the items.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            Dim i As Integer
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked Then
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
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so the clicked item is judged by e.NewValue
    ''' and the others by their current Checked. Any unticked item clears select-all under chkLod.
    ''' If every item is ticked, select-all is set.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            Dim i As Integer
            For i = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    If e.NewValue Then
                        ' checked
                    Else
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                ElseIf Not lstCustom.Items(i).Checked Then
                    chkLod = 1
                    chkCustomSelectAll.Checked = False
                    chkLod = 0
                    Exit Sub
                End If
            Next
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Saves the ticked ids as the course selection and reloads the parts. With nothing ticked, the
    ''' combo falls back to -9999 and the saved selection is dropped. Setting ctrl.SelectedValue
    ''' here does not rerun the course handler's logic, because the focus is not on cboCourse.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            Call customOKk()
            If index > 0 Then
                If cmbString = clscustomarray.Course Then
                    Call contentDelete(clscustomarray.Course)
                    Call customAdd(clscustomarray.Course, strarray)
                    Call fillPart()
                End If
            Else
                ctrl.SelectedValue = -9999
                Call contentDelete(clscustomarray.Course)
                Call fillPart()
            End If
            ' A ticked select-all puts the combo on -9998 and reloads parts from the selection
            ' just saved.
            If chkCustomSelectAll.Checked Then
                ctrl.SelectedValue = -9998
                Call fillPart()
            End If
            ctrl.Focus()
            pnlCustom.Visible = False
            Call uEnableControls(True, cboSection, cboPart, cboSubject, txtOrder, chkShowRptCard, btnSave, btnEdit, btnDelete, dgvCourseSubject)
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Closes the panel without saving anything. With dsCustom empty, the combo falls back to
    ''' -9999. A saved entry under cmbString is kept. When there is none and the combo has no
    ''' selection, any course entry is cleared.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False
        Call uEnableControls(True, cboSection, cboPart, cboSubject, txtOrder, chkShowRptCard, btnSave, btnEdit, btnDelete, dgvCourseSubject)
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Dim deleteFlag As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i)(0) = cmbString Then
                    deleteFlag = 1
                End If
            Next
        Else
            cboCourse.SelectedValue = -9999
        End If
        If deleteFlag = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Course Then
                If ctrl.SelectedIndex = -1 Then
                    Call contentDelete(clscustomarray.Course)
                End If
            End If
        End If
        chkCustomSelectAll.Checked = False
    End Sub
#End Region
#Region "Custom Method"
    Private Sub customOKk()
        ' strarray is grown so that every list item has a slot. index ends as the count of
        ' checked items.
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked Then
                ' SubItems(1) holds column 0 of the combo row, the hidden Id column set up by
                ' listLoad and filled by listCheck.
                strarray(index) = lstCustom.Items(i).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the only table in dsCustom. It is called once, from init, because every other method
    ''' reads Tables(0).
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    ''' <summary>
    ''' Removes each saved row under the given name, for example the course selection, and then
    ''' accepts the change.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If (dsCustom.Tables(0).Rows.Count > 0) Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                    dsCustom.Tables(0).Rows(i).Delete()
                End If
            Next
            dsCustom.AcceptChanges()
        End If
    End Sub
    ''' <summary>
    ''' Joins the first index ids into customCourseId and adds a row holding that list and an IN
    ''' condition. With index 3 and values 4, 8 and 9, Id is 4,8,9 and Condition is Name followed by
    ''' IN(4,8,9).
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, value() As Integer)
        Dim condition As String
        Dim index1 As Integer
        dsCustom.AcceptChanges()
        For i = 0 To index - 1
            If i = 0 Then
                customCourseId = value(i)
            Else
                customCourseId = customCourseId & "," & value(i)
            End If
        Next
        condition = Name & " IN(" & customCourseId & ") "
        index1 = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(index1).Item("Name") = Name
        dsCustom.Tables(0).Rows(index1).Item("Condition") = condition
        dsCustom.Tables(0).Rows(index1).Item("Id") = customCourseId
    End Sub
    ''' <summary>
    ''' Rebuilds the check list from the combo's rows from item 2 onward. It then ticks items whose
    ''' id appears in the saved selection for Name. If several rows share that name, the last one
    ''' decides.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, cbo As System.Windows.Forms.ComboBox)
        Dim i As Integer
        Dim lstItem As ListViewItem
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            For i = 2 To cbo.Items.Count - 1
                lstItem = New ListViewItem()
                lstItem.SubItems.Add(cbo.Items(i)(0))
                lstItem.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(lstItem)
            Next
        Else
            For i = 2 To cbo.Items.Count - 1
                lstItem = New ListViewItem()
                lstItem.SubItems.Add(cbo.Items(i)(0))
                lstItem.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(lstItem)
            Next
        End If
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")
            End If
        Next
        If Not IsNothing(arrayId) Then
            For k = 0 To arrayId.Length - 1
                For j = 0 To lstCustom.Items.Count - 1
                    If arrayId(k) = lstCustom.Items(j).SubItems(1).Text Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shows the panel just below the combo, adding grpSchool's offset to the combo's position. The
    ''' rest of the form stays disabled until OK or Cancel.
    ''' </summary>
    Private Sub showSelectCustom(cbo As System.Windows.Forms.ComboBox)
        pnlCustom.Visible = True
        Call uEnableControls(False, cboSection, cboPart, cboSubject, txtOrder, chkShowRptCard, btnSave, btnEdit, btnDelete, dgvCourseSubject)
        pnlCustom.Focus()
        pnlCustom.Location = New Point(cbo.Left + grpSchool.Left, cbo.Top + cbo.Height + grpSchool.Top)
        pnlCustom.BringToFront()
    End Sub
    ''' <summary>
    ''' The Id column has width 0, so ids sit in a hidden column that is read through SubItems(1).
    ''' </summary>
    Private Sub listLoad()
        Me.lstCustom.Columns.Clear()
        Me.lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        Me.lstCustom.Columns.Add("Id", 0)
        Me.lstCustom.Columns.Add("Name", 180)
        Me.lstCustom.GridLines = False
        Me.lstCustom.MultiSelect = False
        Me.lstCustom.FullRowSelect = True
        Me.lstCustom.View = View.Details
        Me.lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub
#End Region
    ''' <summary>
    ''' Observer callback. On &lt;SUBJECT&gt; it reloads the subject list with the same query as
    ''' fillSubject, and other messages are ignored.
    ''' </summary>
    Public Sub update(wMsg As String, wParam As String, lParam As String, sendby As String) Implements IObserver.update
        Select Case wMsg
            Case "<SUBJECT>"
                cboSubject.DataSource = Nothing
                ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE SubjectStatus <>'T'", cboSubject, conSchool, False, False, True, False, False, 2, "Asc", "", Nothing)
        End Select
    End Sub
End Class
