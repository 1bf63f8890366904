' Maintains USACourseSubjectAssessment records, each tying a course subject (course, part
' gcnstPart1Id, subject) to an assessment type with a weightage, an order and a promotion flag.
' The section, course, part and subject combos cascade, so each refill uses the value picked above
' it. The course and subject combos also offer All (-9999) and Custom (-9998), which getCourseId
' and getSubjectId turn into comma-separated id lists in each combo's Tag for the IN (...)
' clauses. Custom picks are kept in dsCustom and chosen through the PnlCustom checklist. Save and
' delete run in one OleDb transaction, after which the grid is reloaded and the saved row
' reselected.
Imports System.Data.OleDb

''' <summary>
''' Implementing IObserver lets other screens reach update, which reloads the assessment list when
''' it receives the "&lt;ASSESSMENT&gt;" message.
''' </summary>
Public Class frmCourseSubjectAssessment
  Implements IObserver
#Region " System specific procedures "

  ''' <summary>
  ''' Passed as the key to changeMode, isActionAvailable and uMsgBoxDelete, so the save, edit and
  ''' delete permissions all depend on this text.
  ''' </summary>
  Private Const cnstformCaption As String = "Course Subject Assessment Type"
  ''' <summary>
  ''' fillGrid always adds at least this many rows. Filler rows hold Nothing in every cell, which
  ''' the focus searches, the click loader and the painting code all test for.
  ''' </summary>
  Private Const cnstGridMinRows As Byte = 25
  ''' <summary>
  ''' Grid column indexes. They must match the header order given to uDgdfillHeader in initGrid.
  ''' Columns 0 to 6 hold ids and get a width factor of 0, as does the part column.
  ''' </summary>
  Private Const cxCourseSubjectAssessmentId As Byte = 0
  Private Const cxSectionId As Byte = 1
  Private Const cxCourseID As Byte = 2
  Private Const cxPartId As Byte = 3
  Private Const cxCourseSubjectId As Byte = 4
  Private Const cxAssessmentId As Byte = 5
  Private Const cxSubjectId As Byte = 6
  Private Const cxCourse As Byte = 7
  Private Const cxPart As Byte = 8
  Private Const cxSubject As Byte = 9
  Private Const cxAssessmentOrder As Byte = 10
  Private Const cxAssessmentName As Byte = 11
  Private Const cxWeightage As Byte = 12
  Private Const cxConsiderPromotion As Byte = 13

  ''' <summary>
  ''' True while an existing record is loaded. It is taken from the value changeMode returns. It
  ''' makes saveCSAssessment update instead of insert, skips the final-setting check in isValidSave,
  ''' and is required by isValidDelete.
  ''' </summary>
  Dim editMode As Boolean
  ''' <summary>
  ''' Key of the loaded record, or -1 when none is loaded. Save also sets it to the last inserted or
  ''' updated key so that row can be reselected.
  ''' </summary>
  Dim courseSubjectAssessmentId As Long
  Dim courseId As String
  Dim partId As String
  Dim customCourseId As String
  Dim customSubjectId As String
  Dim considerpromotion As String
  Dim ioSubject As Boolean = False
  Dim s As Integer
  Dim d As Integer
  ''' <summary>
  ''' Ids ticked in the custom checklist, packed from index 0 by customOKSave and joined by
  ''' customAdd.
  ''' </summary>
  Dim strarray(50) As Integer
  Dim cntArray(1) As Integer
  Dim txtVl As Integer
  Dim cntCont As Integer
  Dim membCnt As Integer
  Dim rowchecknum As Integer
  ''' <summary>
  ''' Count of ticked checklist items, set by customOKSave. customAdd joins exactly this many
  ''' entries of strarray, and btnCustomOK treats 0 as "nothing ticked".
  ''' </summary>
  Dim index As Integer
  Dim contn1 As Integer
  Dim index1 As Integer
  ''' <summary>
  ''' One table (built by customok) with Name, Condition and Id text columns and one row per stored
  ''' custom selection. Id holds the comma list, and Condition holds "Name IN(ids) " for fillPart.
  ''' </summary>
  Dim dsCustom As New DataSet
  ''' <summary>
  ''' Ids of the stored custom selection for the combo being edited, split from its Id text;
  ''' listCheck uses them to re-tick the checklist.
  ''' </summary>
  Dim arrayId As Array
  ''' <summary>
  ''' Set to customArray.Course or customArray.Subject when the custom panel opens, so the OK and
  ''' Cancel handlers know which stored list to change.
  ''' </summary>
  Dim cmbString As String
  Dim cmbsubString As String
  ''' <summary>
  ''' Set to 1 once the form has loaded. The subject handler drops it to 0 while it runs, so a
  ''' SelectedIndexChanged raised by its own work does not re-enter the custom branch.
  ''' </summary>
  Dim loadFlag As Integer
  ''' <summary>
  ''' Set to 1 by lstCustom_ItemCheck just before it changes the select-all box, so
  ''' chkCustomSelectAll_CheckedChanged does not re-tick or clear every item.
  ''' </summary>
  Dim chkLod As Integer
  ''' <summary>
  ''' The combo that opened the custom panel. customEnableCtrls and btnCustomOK read it, so it must
  ''' be set before showSelectCustom runs.
  ''' </summary>
  Dim ctrl As System.Windows.Forms.ComboBox
  Dim customArray As New clsCustomArray
  ''' <summary>
  ''' Set True when a save is rejected as a duplicate. saveRefresh then leaves the entered values in
  ''' place for correction.
  ''' </summary>
  Dim flagRefresh As Boolean = False
  ''' <summary>
  ''' Key of the record to highlight in the grid after a save; getFocusonCourseSubjectAssessmentId
  ''' looks it up.
  ''' </summary>
  Dim SelectedCourseSubjectAssTypeId As Integer
#End Region
#Region " Initialise "

  ''' <summary>
  ''' Order matters. initform fills the combos and grid headers. customok must create
  ''' dsCustom.Tables(0) before refreshform, whose contentDelete calls read that table. listLoad
  ''' sets up the checklist columns used later by listCheck.
  ''' </summary>
  Private Sub init()

    initform()
    customok()
    listLoad()
    refreshform()

  End Sub

  ''' <summary>
  ''' Returns the form to new-record mode: blank inputs, reloaded grid, no stored custom lists, and
  ''' permission-based Save/Delete buttons.
  ''' </summary>
  Private Sub refreshform()
    'Clear data controls
    courseSubjectAssessmentId = -1
    fillGrid()
    cboSection.Select()
    uTxtClear(txtWeightage, txtOrder)
    chkbxPromotion.Checked = False
    PnlCustom.Visible = False
    'controls 
    uEnableControls(True, cboSection, cboCourse, cboPart, cboSubject, cboAssessment, txtWeightage, chkbxPromotion, dgvCourseSubjectAssmnt, btnSave, btnEdit, btnDelete)
    chkCustomSelectAll.Checked = False
    txtOrder.Enabled = False
    ' Dropping both stored custom lists stops an earlier Custom pick from feeding the Condition
    ' and Tag of later queries.
    contentDelete(customArray.Course)
    contentDelete(customArray.Subject)
    ' changeMode is given False here and its result becomes editMode, so the form is in new mode
    ' from this point.
    editMode = changeMode(Me, cnstformCaption, False)
    btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
    btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
  End Sub

  ''' <summary>
  ''' Runs after a committed save. It does nothing when flagRefresh marks a rejected duplicate, so
  ''' the user can amend the input. Otherwise it reloads the grid, keeps the course/part/subject
  ''' context, and returns to new mode.
  ''' </summary>
  Private Sub saveRefresh()
    If flagRefresh = False Then
      PnlCustom.Visible = False
      uEnableControls(True, cboSection, cboCourse, cboSubject, cboAssessment, chkbxPromotion, dgvCourseSubjectAssmnt, txtWeightage, btnSave, btnEdit, btnDelete)
      btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
      btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
      uTxtClear(txtWeightage, txtOrder)
      chkbxPromotion.Checked = False
      ' -99999 is the placeholder value that isValidSave rejects, so the next save needs a fresh
      ' assessment pick.
      cboAssessment.SelectedValue = -99999
      fillGrid()
      ' The condition is true only when the subject is All (-9999) or Custom (-9998).
      If Not (cboSubject.SelectedValue <> -9998L And cboSubject.SelectedValue <> -9999L) Then
        txtOrder.Text = ""
      End If
      ' Refilling a combo resets its data source and selection. The current course, part and
      ' subject are therefore saved first and set again after each dependent refill, so the user
      ' stays on the same subject after an edit.
      If (editMode) Then
        Dim intCourseId As Integer = cboCourse.SelectedValue
        Dim intPartId As Integer = cboPart.SelectedValue
        Dim intSubjectId As Integer = cboSubject.SelectedValue
        fillCourse()
        cboCourse.SelectedValue = intCourseId
        fillPart()
        cboPart.SelectedValue = intPartId
        fillSubject()
        cboSubject.SelectedValue = intSubjectId
        cboAssessment.Focus()
      End If
      ' Highlights the saved record, then clears the loaded key and switches back to new mode, so
      ' the next save inserts.
      getFocusonCourseSubjectAssessmentId(SelectedCourseSubjectAssTypeId)
      courseSubjectAssessmentId = -1
      editMode = changeMode(Me, cnstformCaption, False)

    End If
  End Sub

  ''' <summary>
  ''' Section is loaded fully. Course, part and subject use the 1=2 queries, so they hold no data
  ''' rows until a section is chosen. Assessment types are loaded at once.
  ''' </summary>
  Private Sub initcombo()
    fillSection()
    fillInitCourse()
    fillInitPart()
    fillInitSubject()
    fillAssessment()
  End Sub

  Private Sub initform()
    showTitleIcon(Me)
    initcombo()
    initGrid()
  End Sub

  Private Sub fillSection()
    cboSection.DataSource = Nothing
    ' Sections are listed by their SlOrder column.
    ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, , , True, , , "2", "Asc", "SlOrder")
  End Sub

  Private Sub fillInitCourse()
    cboCourse.DataSource = Nothing
    ' WHERE 1=2 returns no rows, so the combo has only what ucboFillBySort adds itself.
    ucboFillBySort("CourseID", "Description", "Courses where 1=2 ", cboCourse, conSchool, , , True, , , "2", "Asc")
  End Sub

  Private Sub fillInitPart()
    cboPart.DataSource = Nothing
    ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, , , True, , , "2", "Asc")
    cboPart.Enabled = True
  End Sub

  Private Sub fillInitSubject()
    cboSubject.DataSource = Nothing
    ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster where 1=2", cboSubject, conSchool, , , True, , , "2", "Asc")
  End Sub

  Private Sub fillCourse()
    cboCourse.DataSource = Nothing
    ' Courses of the chosen section, ordered by CourseOrder. The combo's first two items are not
    ' course rows, so a count of exactly 2 means the section has no courses, and the combo is
    ' reset to the empty form.
    ucboFillBySort("Courses.CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, True, True, , , , "2", "Asc", "CourseOrder")
    If cboCourse.Items.Count = 2 Then
      fillInitCourse()
    End If
  End Sub

  Private Sub fillPart()
    cboPart.DataSource = Nothing
    ' No course rows means there is nothing to join to, so part falls back to the empty list.
    If cboCourse.Items.Count = 2 Then
      fillInitPart()
    Else
      ' Refreshes cboCourse.Tag, which the All branch below places inside IN (...).
      getCourseId()
      ' All: the part is looked up across every listed course. DISTINCT gives one row when several
      ' courses share the part.
      If cboCourse.SelectedValue = -9999L Then
        ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId" &
                      " WHERE USAPartMaster.PartId = " & gcnstPart1Id & " And  USACoursePart.CourseId In (" & cboCourse.Tag & ")", cboPart, conSchool, , , True, , , "2", "Asc", "PartOrder")
      ElseIf cboCourse.SelectedValue = -9998L Then
        ' Custom: the WHERE text is the Condition of the last dsCustom row. btnCustomOK deletes
        ' and re-adds the course row before calling this, so that row is the newest stored course
        ' selection.
        ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId" &
                      " WHERE USAPartMaster.PartId = " & gcnstPart1Id & " And  " & dsCustom.Tables(0).Rows(dsCustom.Tables(0).Rows.Count - 1)("Condition"), cboPart, conSchool, , , True, , , "2", "Asc", "PartOrder")
      Else
        ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId" &
                      " WHERE USAPartMaster.PartId = " & gcnstPart1Id & " And CourseId =" & cboCourse.SelectedValue, cboPart, conSchool, , , True, , , "2", "Asc", "PartOrder")
      End If
    End If
    ' More than one item means the query found a part row. The selection is then set to
    ' gcnstPart1Id, and in both inner branches the combo is locked. With no part rows, the combo
    ' shows the placeholder and stays enabled.
    If cboPart.Items.Count > 1 Then
      If cboPart.FindString(gcnstPart1) Then
        cboPart.SelectedValue = CInt(gcnstPart1Id)
        uEnableControls(False, cboPart)
      Else
        cboPart.SelectedValue = -99999
        uEnableControls(False, cboPart)
      End If
    Else
      cboPart.SelectedValue = -99999
      uEnableControls(True, cboPart)
    End If
  End Sub

  ''' <summary>
  ''' getCourseId runs first so cboCourse.Tag matches the current course choice. A placeholder part
  ''' gives an empty list. For All or Custom courses, subjects are merged across the Tag courses
  ''' with DISTINCT. For a single course, Tag holds that one id and subjects follow SlOrder.
  ''' </summary>
  Private Sub fillSubject()
    cboSubject.DataSource = Nothing
    getCourseId()
    If cboPart.SelectedValue = -99999L Then
      ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId" &
                     " WHERE 1=2", cboSubject, conSchool, , , True, , , "2", "Asc")
    ElseIf cboCourse.SelectedValue = -9998L Or cboCourse.SelectedValue = -9999L Then
      ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId)" &
                     " On USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
                     " WHERE PartId=" & cboPart.SelectedValue & " And CourseId In(" & cboCourse.Tag & ")", cboSubject, conSchool, True, True, , , , "2", "Asc")
    Else
      ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId)" &
                     " On USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
                     " WHERE PartId=" & cboPart.SelectedValue & " And CourseId In(" & cboCourse.Tag & ")", cboSubject, conSchool, True, True, , , , "2", "Asc", "SlOrder")
    End If
    ' A count of 2 means the subject query returned no data rows, so the combo is rebuilt with the
    ' empty 1=2 query.
    If cboSubject.Items.Count = 2 Then
      cboSubject.DataSource = Nothing
      ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId" &
                     " WHERE 1=2", cboSubject, conSchool, , , True, , , "2", "Asc")
    End If
  End Sub
  
  ''' <summary>
  ''' getSubjectId refreshes cboSubject.Tag, which saveCSAssessment and isExisitFinalAssessment
  ''' read. The assessment with id gcnstCoScholasticId is left out of the list.
  ''' </summary>
  Private Sub fillAssessment()
    getSubjectId()
    cboAssessment.DataSource = Nothing
    ucboFillBySort("AssessmentId", "AssessmentShort", "USAAssessmentMaster where AssessmentId <>" & gcnstCoScholasticId, cboAssessment, conSchool, , , True, , , "2", "Asc")
  End Sub
#End Region

#Region " Grid "

  ''' <summary>
  ''' Builds the 14 grid columns in the order of the cx constants. Only the course, subject, order,
  ''' assessment, weightage and promotion columns get a non-zero width factor.
  ''' </summary>
  Private Sub initGrid()
    uDgdfillHeader(dgvCourseSubjectAssmnt, "CourseSubjectAssessmentId", "SectionID", "CourseID", "PartId", "CourseSubjectId",
                   "AssessmentId", "SubjectId", "Course", "Part", "Subject", "Order", "Assessment Type", "Weightage", "Promotion")
    uDgdSetColumnWidthAuto(dgvCourseSubjectAssmnt, 0, 0, 0, 0, 0, 0, 0, 0.8, 0, 1.5, 0.7, 1.5, 0.7, 0.7)
    udgdColumnAlign(dgvCourseSubjectAssmnt, DataGridViewContentAlignment.MiddleLeft, cxSectionId, cxCourseID, cxPartId, cxCourseSubjectId,
                    cxAssessmentId, cxSubjectId, cxCourse, cxPart, cxSubject, cxAssessmentOrder, cxAssessmentName, cxWeightage, cxConsiderPromotion)
    ' This runs after the left alignment, so for the weightage and order columns the centred
    ' setting is the last one applied.
    udgdColumnAlign(dgvCourseSubjectAssmnt, DataGridViewContentAlignment.MiddleCenter, cxWeightage, cxAssessmentOrder)
    udgdColumnNotSortable(dgvCourseSubjectAssmnt, cxCourseSubjectAssessmentId, cxSectionId, cxCourseID, cxPartId, cxCourseSubjectId,
                          cxAssessmentId, cxSubjectId, cxCourse, cxPart, cxSubject, cxAssessmentOrder, cxAssessmentName, cxWeightage, cxConsiderPromotion)
    With dgvCourseSubjectAssmnt
      ' The course column takes up any spare grid width.
      .Columns(cxCourse).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
      .RowHeadersVisible = False
      .AllowUserToResizeColumns = False
      .AllowUserToOrderColumns = False
      .AllowUserToResizeRows = False
      ' Rows cannot be added, deleted or reordered from the grid. Records change only through the
      ' form controls, and every column is made non-sortable so the row order that the cell
      ' merging relies on is kept.
      .AllowUserToAddRows = False
      .AllowUserToDeleteRows = False
      .MultiSelect = False
      .TabStop = False
      .SelectionMode = DataGridViewSelectionMode.FullRowSelect
      .Columns(cxSectionId).ReadOnly = True
      .Columns(cxCourse).ReadOnly = True
      .Columns(cxPart).ReadOnly = True
      .Columns(cxSubjectId).ReadOnly = True
      .Columns(cxAssessmentOrder).ReadOnly = True
      .Columns(cxAssessmentName).ReadOnly = True
      .Columns(cxWeightage).ReadOnly = True
      .Columns(cxConsiderPromotion).ReadOnly = True
    End With
  End Sub


  ''' <summary>
  ''' Loads every assessment record of part gcnstPart1Id. They are ordered by course order, part
  ''' order, subject SlOrder and assessment order, so equal course and subject values sit in
  ''' adjacent rows, which dgvCourseSubjectAssmnt_CellPainting needs for merging.
  ''' </summary>
  Public Sub fillGrid()
    Dim dt As New DataTable
    Dim strCmd As String = "SELECT Courses.Description, USACourseSubject.CourseSubjectId ,USAPartMaster.PartName+' '+USAPartMaster.Description AS PartDescription, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectAssessment.Weightage, USACourseSubjectAssessment.ConsiderPromotion, Sections.SectionID, USACourseSubjectAssessment.CourseSubjectAssessmentId, Sections.Description AS SectionDescription, Courses.CourseID, USAPartMaster.PartId, USASubjectMaster.SubjectId,USACourseSubjectAssessment.AssessmentId
                  FROM USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN (((Sections INNER JOIN (Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) ON (Sections.SectionID = Courses.SectionID) AND (Sections.SectionId = Courses.SectionId)) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId where USAPartMaster.PartId= " & gcnstPart1Id & " ORDER BY Courses.CourseOrder, USAPartMaster.PartOrder, USACourseSubject.SlOrder,USACourseSubjectAssessment.AssessmentOrder"

    With dgvCourseSubjectAssmnt
      Dim dbcon As OleDbConnection
      dt = getDataTable(strCmd, dbcon)
      ' Clears the grid and adds cnstGridMinRows filler rows. Extra records each add one row. With
      ' 30 records, rows 0 to 24 are reused and 5 are added; with 10 records, rows 10 to 24 stay
      ' blank.
      .Rows.Clear()
      .Rows.Add(cnstGridMinRows)
      For RecordIndex As Integer = 0 To dt.Rows.Count - 1
        If RecordIndex >= .Rows.Count Then .Rows.Add()
        .Rows(RecordIndex).Cells(cxCourseSubjectAssessmentId).Value = dt.Rows(RecordIndex).Item("CourseSubjectAssessmentId")
        .Rows(RecordIndex).Cells(cxSectionId).Value = dt.Rows(RecordIndex).Item("SectionID")
        .Rows(RecordIndex).Cells(cxCourseID).Value = dt.Rows(RecordIndex).Item("CourseID")
        .Rows(RecordIndex).Cells(cxPartId).Value = dt.Rows(RecordIndex).Item("PartId")
        .Rows(RecordIndex).Cells(cxCourseSubjectId).Value = dt.Rows(RecordIndex).Item("CourseSubjectId")
        .Rows(RecordIndex).Cells(cxAssessmentId).Value = dt.Rows(RecordIndex).Item("AssessmentId")
        .Rows(RecordIndex).Cells(cxSubjectId).Value = dt.Rows(RecordIndex).Item("SubjectId")
        .Rows(RecordIndex).Cells(cxCourse).Value = dt.Rows(RecordIndex).Item("Description")
        .Rows(RecordIndex).Cells(cxPart).Value = dt.Rows(RecordIndex).Item("PartDescription")
        .Rows(RecordIndex).Cells(cxSubject).Value = dt.Rows(RecordIndex).Item("SubjectName")
        ' An order of 0 is shown as a blank cell. loadCSAssessment turns a blank cell into empty
        ' text, and saving empty text writes 0 again, so 0 means "no order".
        If dt.Rows(RecordIndex).Item("AssessmentOrder") = 0 Then
          .Rows(RecordIndex).Cells(cxAssessmentOrder).Value = Nothing
        Else
          .Rows(RecordIndex).Cells(cxAssessmentOrder).Value = dt.Rows(RecordIndex).Item("AssessmentOrder")
        End If
        .Rows(RecordIndex).Cells(cxAssessmentName).Value = dt.Rows(RecordIndex).Item("AssessmentShort")
        ' Weightage of 0 is also shown blank. Save writes 0 when promotion is ticked and the
        ' weightage is left empty.
        If dt.Rows(RecordIndex).Item("Weightage") = 0 Then
          .Rows(RecordIndex).Cells(cxWeightage).Value = Nothing
        Else
          .Rows(RecordIndex).Cells(cxWeightage).Value = dt.Rows(RecordIndex).Item("Weightage")
        End If
        ' Only "Y" is shown as Yes; any other stored value is shown as No. loadCSAssessment
        ' compares this text with "Yes".
        If dt.Rows(RecordIndex).Item("ConsiderPromotion") = "Y" Then
          .Rows(RecordIndex).Cells(cxConsiderPromotion).Value = "Yes"
        Else
          .Rows(RecordIndex).Cells(cxConsiderPromotion).Value = "No"
        End If
      Next
    End With
    dt.Dispose()
  End Sub

  ''' <summary>
  ''' Selects the course cell of the first row holding courseId, skipping filler rows. If no row
  ''' matches, as with the All and Custom values, the selection does not change.
  ''' </summary>
  Private Sub getFocusonCourse(ByVal courseId As Integer)
    Dim inumbers As Integer = courseId
    Dim r As Integer = -1
    For Each item As DataGridViewRow In dgvCourseSubjectAssmnt.Rows
      If item.Cells(cxCourseID).Value IsNot Nothing Then
        If CInt(item.Cells(cxCourseID).Value).Equals(inumbers) Then
          r = item.Index
          Exit For
        End If
      End If
    Next
    If Not r = -1 Then dgvCourseSubjectAssmnt.Rows(r).Cells(cxCourse).Selected = True
  End Sub

  ''' <summary>
  ''' Same search by record key, selecting the assessment cell. saveRefresh uses it to highlight the
  ''' record just saved.
  ''' </summary>
  Private Sub getFocusonCourseSubjectAssessmentId(ByVal courseSubAssTypeId As Integer)
    Dim inumbers As Integer = courseSubAssTypeId
    Dim r As Integer = -1
    For Each item As DataGridViewRow In dgvCourseSubjectAssmnt.Rows
      If item.Cells(cxCourseSubjectAssessmentId).Value IsNot Nothing Then
        If CInt(item.Cells(cxCourseSubjectAssessmentId).Value).Equals(inumbers) Then
          r = item.Index
          Exit For
        End If
      End If
    Next
    If Not r = -1 Then dgvCourseSubjectAssmnt.Rows(r).Cells(cxAssessmentName).Selected = True

  End Sub

#End Region

#Region " Delete / Save "

  ''' <summary>
  ''' Builds the comma-separated CourseID list in cboCourse.Tag that the IN (...) clauses use. All
  ''' (-9999) takes every item from index 2 on, because the first two items are not course rows.
  ''' Custom (-9998) takes the Id of the stored course selection in dsCustom. Any other value is
  ''' the single selected id. Example: All
  ''' over courses 4, 7 and 9 gives "4,7,9".
  ''' </summary>
  Private Sub getCourseId()
    ' Tag is cleared first so no old list survives. If All is chosen but there are no course rows,
    ' or Custom has no stored row, Tag stays empty.
    cboCourse.Tag = ""
    If cboCourse.SelectedValue = -9999L Then
      For index As Integer = 2 To (cboCourse.Items.Count - 1)
        If index = 2 Then
          Dim drv As DataRowView = DirectCast(cboCourse.Items(index), DataRowView)
          cboCourse.Tag = (drv("Id").ToString())
        Else
          Dim drv As DataRowView = DirectCast(cboCourse.Items(index), DataRowView)
          cboCourse.Tag += ("," & drv("Id").ToString())
        End If
      Next
    ElseIf cboCourse.SelectedValue = -9998L Then
      ' If more than one stored row has the course name, the last one wins.
      For Each drCustom As DataRow In dsCustom.Tables(0).Rows
        If drCustom("Name") = customArray.Course Then cboCourse.Tag = drCustom("Id")
      Next
    Else
      cboCourse.Tag = cboCourse.SelectedValue
    End If
  End Sub

  ''' <summary>
  ''' Same rule for subjects. Custom reads the Id of the stored subject selection in dsCustom.
  ''' </summary>
  Private Sub getSubjectId()
    cboSubject.Tag = ""
    If cboSubject.SelectedValue = -9999L Then
      For index As Integer = 2 To (cboSubject.Items.Count - 1)
        If index = 2 Then
          Dim drv As DataRowView = DirectCast(cboSubject.Items(index), DataRowView)
          cboSubject.Tag = (drv("Id").ToString())
        Else
          Dim drv As DataRowView = DirectCast(cboSubject.Items(index), DataRowView)
          cboSubject.Tag += ("," & drv("Id").ToString())
        End If
      Next
    ElseIf cboSubject.SelectedValue = -9998L Then
      For Each drCustom As DataRow In dsCustom.Tables(0).Rows
        If drCustom("Name") = customArray.Subject Then cboSubject.Tag = drCustom("Id")
      Next
    Else
      cboSubject.Tag = cboSubject.SelectedValue
    End If
  End Sub

  ''' <summary>
  ''' Checks the inputs in screen order and focuses the first one that is missing. The -99999
  ''' placeholder counts as "not chosen".
  ''' </summary>
  Private Function isValidSave() As Boolean
    If cboSection.SelectedValue = -99999L Then
      uMsgE("Select Section")
      cboSection.Focus()
      Return False
    ElseIf cboCourse.SelectedValue = -99999L Then
      uMsgE("Select Course")
      cboCourse.Focus()
      Return False
    ElseIf cboPart.SelectedValue = -99999L Then
      uMsgE("Part is not set for this Course")
      cboPart.Focus()
      Return False
    ElseIf cboSubject.SelectedValue = -99999L Then
      uMsgE("Subject is not set for this Part")
      cboSubject.Focus()
      Return False
    ElseIf cboAssessment.SelectedValue = -99999L Then
      uMsgE("Select Assessment Type")
      cboAssessment.Focus()
      Return False
    ElseIf String.IsNullOrWhiteSpace(txtWeightage.Text) And chkbxPromotion.Checked = False Then
      uMsgE("Enter Weightage")
      txtWeightage.Focus()
      Return False
    ElseIf isExisitFinalAssessment() = True And editMode = False Then
      uMsgE("Assessment Type already set in Termly Conversion Settings")
      cboAssessment.Focus()
      Return False
    Else
      Return True
    End If
  End Function

  ''' <summary>
  ''' Expands the course and subject Tag lists into every matching CourseSubjectId and processes
  ''' each one. In edit mode it updates the loaded record using the first pair only, then exits. In
  ''' new mode it inserts where the assessment is missing. Where it exists, it overwrites the
  ''' existing record when All or Custom is involved, and otherwise rejects it as a duplicate.
  ''' Example: All courses 4,7 with subject 12 in both gives two CourseSubjectIds, each handled in
  ''' turn.
  ''' </summary>
  Private Sub saveCSAssessment(ByVal tranObj As OleDbTransaction)
    Dim Cmd As New OleDbCommand
    Dim mExist As New DataTable
    Dim hshRecord As Hashtable
    Dim dttEach As New DataTable
    Dim dttAdd As New DataTable
    Dim dttCourseSubjectAssessment As New DataTable
    Dim dttremain As New DataTable
    Dim drw() As DataRow
    ' Every course/subject pair in both IN lists that exists in USACourseSubject, read inside the
    ' open transaction.
    dttCourseSubjectAssessment = getDataTable("SELECT  USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectId, Courses.CourseID FROM Courses
                       INNER JOIN (USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId =
                       USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON Courses.CourseId = 
                       USACoursePart.CourseId WHERE Courses.CourseID In ( " & cboCourse.Tag & ")" & " AND USASubjectMaster.SubjectId In ( " & cboSubject.Tag & ")", conSchool, tranObj)
    ' The whole assessment table is read once and then filtered in memory with DataTable.Select
    ' for each course subject.
    dttEach = getDataTable("SELECT CourseSubjectAssessmentId,CourseSubjectId,AssessmentId FROM USACourseSubjectAssessment ", conSchool, tranObj)
    For i = 0 To dttCourseSubjectAssessment.Rows.Count - 1
      If editMode = False Then
        ' New mode: any existing record with the same course subject and assessment counts as a
        ' match.
        drw = dttEach.Select("CourseSubjectId=" & dttCourseSubjectAssessment.Rows(i)("CourseSubjectId") & "AND AssessmentId =" & cboAssessment.SelectedValue)
      Else
        ' Edit mode leaves out the loaded record itself, so saving it with the same assessment
        ' does not count as a duplicate.
        drw = dttEach.Select("CourseSubjectId=" & dttCourseSubjectAssessment.Rows(i)("CourseSubjectId") & "AND AssessmentId =" & cboAssessment.SelectedValue & " AND CourseSubjectAssessmentId <> " & courseSubjectAssessmentId)
        If drw.Count = 0 Then
          hshRecord = New Hashtable
          hshRecord.Add("CourseSubjectId", dttCourseSubjectAssessment.Rows(i)("CourseSubjectId"))
          hshRecord.Add("AssessmentId", cboAssessment.SelectedValue)
          ' Weightage rule used in all three write paths: promotion ticked with blank text stores
          ' 0, otherwise Val of the text is stored. Val("12.5") gives 12.5 and Val("") gives 0.
          If chkbxPromotion.Checked = True And txtWeightage.Text.Trim <> "" Then
            hshRecord.Add("Weightage", Val(txtWeightage.Text))
          ElseIf chkbxPromotion.Checked = True And txtWeightage.Text.Trim = "" Then
            hshRecord.Add("Weightage", 0)
          Else
            hshRecord.Add("Weightage", Val(txtWeightage.Text))
          End If
          If txtOrder.Text.Trim <> "" Then
            hshRecord.Add("AssessmentOrder", Val(txtOrder.Text))
          Else
            hshRecord.Add("AssessmentOrder", 0)
          End If
          ' The Y/N value carries its own quote characters, unlike the numeric values added above.
          hshRecord.Add("ConsiderPromotion", IIf(chkbxPromotion.Checked = True, "'Y'", "'N'"))
          ' Updates the loaded record by its key. Exit Sub means only the first course subject row
          ' is used in edit mode.
          saveRecords("USACourseSubjectAssessment", hshRecord, "CourseSubjectAssessmentId=" & courseSubjectAssessmentId, conSchool, tranObj)
          flagRefresh = False
          SelectedCourseSubjectAssTypeId = courseSubjectAssessmentId
          Exit Sub
        Else
          ' Nothing is written. flagRefresh makes saveRefresh keep the input, and btnSave still
          ' commits the empty transaction.
          uMsgE("Assessment Type already added")
          flagRefresh = True
          Exit Sub
        End If
      End If
      If drw.Count > 0 Then
        ' For bulk choices (All or Custom course or subject), an existing record is updated in
        ' place rather than rejected, so applying settings to many subjects also refreshes those
        ' already set up.
        If cboCourse.SelectedValue = -9999L Or cboCourse.SelectedValue = -9998L Or cboSubject.SelectedValue = -9999L Or cboSubject.SelectedValue = -9998L Then
          hshRecord = New Hashtable
          If chkbxPromotion.Checked = True And txtWeightage.Text.Trim <> "" Then
            hshRecord.Add("Weightage", Val(txtWeightage.Text))
          ElseIf chkbxPromotion.Checked = True And txtWeightage.Text.Trim = "" Then
            hshRecord.Add("Weightage", 0)
          Else
            hshRecord.Add("Weightage", Val(txtWeightage.Text))
          End If
          If txtOrder.Text.Trim <> "" Then
            hshRecord.Add("AssessmentOrder", Val(txtOrder.Text))
          Else
            hshRecord.Add("AssessmentOrder", 0)
          End If
          hshRecord.Add("ConsiderPromotion", IIf(chkbxPromotion.Checked = True, "'Y'", "'N'"))
          saveRecords("USACourseSubjectAssessment", hshRecord, "CourseSubjectAssessmentId=" & drw(0)("CourseSubjectAssessmentId"), conSchool, tranObj)
          ' Remembers the updated key so the grid can highlight it after the save.
          courseSubjectAssessmentId = CLng(drw(0)("CourseSubjectAssessmentId"))
          flagRefresh = False
          SelectedCourseSubjectAssTypeId = courseSubjectAssessmentId
        Else
          ' A single course and single subject that already has this assessment is refused, and
          ' the loop stops.
          uMsgE("Assessment Type already added")
          flagRefresh = True
          Exit Sub
        End If
      Else
        hshRecord = New Hashtable
        ' New key taken within the same transaction as the insert that uses it.
        courseSubjectAssessmentId = getNewUnreservedId("CourseSubjectAssessmentId", "USACourseSubjectAssessment", conSchool, tranObj)
        hshRecord.Add("CourseSubjectAssessmentId", courseSubjectAssessmentId)
        hshRecord.Add("CourseSubjectId", dttCourseSubjectAssessment.Rows(i)("CourseSubjectId"))
        hshRecord.Add("AssessmentId", cboAssessment.SelectedValue)
        If chkbxPromotion.Checked = True And txtWeightage.Text.Trim <> "" Then
          hshRecord.Add("Weightage", Val(txtWeightage.Text))
        ElseIf chkbxPromotion.Checked = True And txtWeightage.Text.Trim = "" Then
          hshRecord.Add("Weightage", 0)
        Else
          hshRecord.Add("Weightage", Val(txtWeightage.Text))
        End If
        If txtOrder.Text <> "" Then
          hshRecord.Add("AssessmentOrder", Val(txtOrder.Text))
        Else
          hshRecord.Add("AssessmentOrder", 0)
        End If
        hshRecord.Add("ConsiderPromotion", IIf(chkbxPromotion.Checked = True, "'Y'", "'N'"))
        ' Given an empty condition, unlike the keyed updates above, and with the full set of
        ' fields including the new key.
        saveRecords("USACourseSubjectAssessment", hshRecord, "", conSchool, tranObj)
      End If
    Next
    ' The last key inserted or updated in the loop is the one reselected in the grid.
    SelectedCourseSubjectAssTypeId = courseSubjectAssessmentId
  End Sub

  ''' <summary>
  ''' Sets up the shared frmSelect lookup over the same joins and order as the grid, limited to part
  ''' gcnstPart1Id. The first field is the record key, followed by six display fields that match
  ''' currCols and the six captions. The chosen key comes back in gSelectReturnId, which
  ''' btnEdit_Click reads.
  ''' </summary>
  Private Sub selectCourseSubjectAssmnt()
    With frmSelect
      ' The Switch expression turns the stored Y/N into Yes/No in the query itself.
      .LoadSelectDet("USACourseSubjectAssessment.CourseSubjectAssessmentId", "Courses.Description",
                     "USASubjectMaster.SubjectName", "USACourseSubjectAssessment.AssessmentOrder", "USAAssessmentMaster.AssessmentShort", "USACourseSubjectAssessment.Weightage",
                     "Switch(ConsiderPromotion ='Y','Yes',ConsiderPromotion ='N','No')", "''", "''", "''", "''")
      .currTable = "  USAAssessmentMaster INNER JOIN (USAPartMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN (USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId "
      .currOrderBy = "Courses.CourseOrder, USAPartMaster.PartOrder, USACourseSubject.SlOrder,USACourseSubjectAssessment.AssessmentOrder"
      .IsExtendedSearch = True
      ' Opens the dialog at an offset from this form's position, sized to the grid's height and
      ' width.
      .currLeft = Me.Location.X + 11
      .currTop = Me.Location.Y + 200
      .currConn = conSchool
      .currWhere = " USACoursePart.PartId =  " & gcnstPart1Id
      .currFormHW(Me.dgvCourseSubjectAssmnt.Height, dgvCourseSubjectAssmnt.Width)
      .currCapName1 = "Course"
      .currCapName2 = "Subject"
      .currCapName3 = "Order"
      .currCapName4 = "Assessment Type"
      .currCapName5 = "Weightage"
      .currCapName6 = "Promotion"
      .currColWidth(1.5, 3, 1, 3, 1.5, 1.5)
      .currCols = 6
      .ShowDialog()
    End With
  End Sub
  ''' <summary>
  ''' Loads the record under the grid's current row into the controls. A filler row holds Nothing,
  ''' which compares as 0 here, so clicking it loads nothing.
  ''' </summary>
  Private Sub loadCSAssessment()
    If dgvCourseSubjectAssmnt.CurrentRow.Cells(cxCourseSubjectAssessmentId).Value <> 0 Then
      courseSubjectAssessmentId = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxCourseSubjectAssessmentId).Value
      SelectedCourseSubjectAssTypeId = courseSubjectAssessmentId

      ' Each fill depends on the value set just before it: section, then courses of that section,
      ' then parts of that course, then subjects of that part. Tag is set directly to the single
      ' id because an edit always concerns one course and subject.
      cboSection.SelectedValue = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxSectionId).Value
      fillEditCourse()
      cboCourse.SelectedValue = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxCourseID).Value
      cboCourse.Tag = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxCourseID).Value
      fillEditPart()
      cboPart.SelectedValue = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxPartId).Value
      fillEditSubject()
      cboSubject.SelectedValue = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxSubjectId).Value
      cboSubject.Tag = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxSubjectId).Value
      fillAssessment()
      cboAssessment.SelectedValue = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxAssessmentId).Value
      ' Blank grid cells, which stand for stored zeros, become empty text boxes.
      If dgvCourseSubjectAssmnt.CurrentRow.Cells(cxWeightage).Value = Nothing Then
        txtWeightage.Text = ""
      Else
        txtWeightage.Text = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxWeightage).Value
      End If
      If dgvCourseSubjectAssmnt.CurrentRow.Cells(cxAssessmentOrder).Value = Nothing Then
        txtOrder.Text = ""
      Else
        txtOrder.Text = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxAssessmentOrder).Value
      End If
      considerpromotion = dgvCourseSubjectAssmnt.CurrentRow.Cells(cxConsiderPromotion).Value
      ' A promoted record locks weightage entry, matching chkbxPromotion_CheckedChanged.
      If considerpromotion = "Yes" Then
        chkbxPromotion.Checked = True
        txtWeightage.Enabled = False
      Else
        chkbxPromotion.Checked = False
        txtWeightage.Enabled = True
      End If
      editMode = changeMode(Me, cnstformCaption, True)
      cboSection.Focus()
      ' A record referenced by USACourseFinalSetting keeps its promotion flag fixed.
      If isExistingCSAssessment("USACourseFinalSetting", "CourseSubjectAssessmentId =" & courseSubjectAssessmentId) = True Then
        uEnableControls(False, chkbxPromotion)
        cboAssessment.Focus()
      Else
        uEnableControls(True, chkbxPromotion)
        cboAssessment.Focus()
      End If
      ' A record referenced by USACourseSubjectTrial has section, course, subject and assessment
      ' locked. Otherwise only section and course are locked, and subject and assessment stay
      ' changeable.
      If isExistingCSAssessment("USACourseSubjectTrial", "CourseSubjectAssessmentId =" & courseSubjectAssessmentId) = True Then
        uEnableControls(False, cboSection, cboCourse, cboSubject, cboAssessment)
        cboAssessment.Focus()
      Else
        uEnableControls(False, cboSection, cboCourse)
        uEnableControls(True, cboSubject, cboAssessment)
        cboAssessment.Focus()
      End If
      btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.EditAction)


    End If
  End Sub


  ''' <summary>
  ''' Does the same as loadCSAssessment but reads the record by key from the database after a lookup
  ''' pick. It maps raw values itself: zero order or weightage becomes empty text, and
  ''' ConsiderPromotion is compared with "Y". Nothing happens when the key is not found under part
  ''' gcnstPart1Id.
  ''' </summary>
  Private Sub loadCourseSubjectDetails(ByVal id As Long)
    Dim dt As New DataTable
    Dim strCmd As String = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, Sections.SectionID, Courses.CourseID, USAPartMaster.PartId, USASubjectMaster.SubjectId, USAAssessmentMaster.AssessmentId, USACourseSubjectAssessment.Weightage,USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectAssessment.ConsiderPromotion
FROM Sections INNER JOIN (USAPartMaster INNER JOIN (USAAssessmentMaster INNER JOIN (USASubjectMaster INNER JOIN (Courses INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON Courses.CourseId = USACoursePart.CourseId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USAPartMaster.PartId = USACoursePart.PartId) ON (Sections.SectionID = Courses.SectionID) AND (Sections.SectionId = Courses.SectionId) where USACoursePart.PartId = " & gcnstPart1Id & " And USACourseSubjectAssessment.courseSubjectAssessmentId =" & id
    Dim dbcon As OleDbConnection
    dt = getDataTable(strCmd, dbcon)
    If dt.Rows.Count > 0 Then
      courseSubjectAssessmentId = CLng(dt.Rows(0).Item("CourseSubjectAssessmentId"))
      cboSection.SelectedValue = dt.Rows(0).Item("SectionID")
      fillEditCourse()
      cboCourse.SelectedValue = dt.Rows(0).Item("CourseID")
      cboCourse.Tag = dt.Rows(0).Item("CourseID")
      fillEditPart()
      cboPart.SelectedValue = dt.Rows(0).Item("PartId")
      fillEditSubject()
      cboSubject.SelectedValue = dt.Rows(0).Item("SubjectId")
      cboSubject.Tag = dt.Rows(0).Item("SubjectId")
      cboAssessment.DataSource = Nothing
      fillAssessment()
      cboAssessment.SelectedValue = dt.Rows(0).Item("AssessmentId")
      If dt.Rows(0).Item("Weightage") = 0 Then
        txtWeightage.Text = ""
      Else
        txtWeightage.Text = dt.Rows(0).Item("Weightage")
      End If
      If dt.Rows(0).Item("AssessmentOrder") = 0 Then
        txtOrder.Text = ""
      Else
        txtOrder.Text = dt.Rows(0).Item("AssessmentOrder")
      End If
      considerpromotion = dt.Rows(0).Item("ConsiderPromotion")
      If considerpromotion = "Y" Then
        chkbxPromotion.Checked = True
        txtWeightage.Enabled = False
      Else
        chkbxPromotion.Checked = False
        txtWeightage.Enabled = True
      End If
      editMode = changeMode(Me, cnstformCaption, True)
      If isExistingCSAssessment("USACourseFinalSetting", "CourseSubjectAssessmentId =" & courseSubjectAssessmentId) = True Then
        uEnableControls(False, chkbxPromotion)
        cboAssessment.Focus()
      Else
        uEnableControls(True, chkbxPromotion)
        cboAssessment.Focus()
      End If
      If isExistingCSAssessment("USACourseSubjectTrial", "CourseSubjectAssessmentId =" & courseSubjectAssessmentId) = True Then
        uEnableControls(False, cboSection, cboCourse, cboSubject, cboAssessment)
        cboAssessment.Focus()
      Else
        uEnableControls(False, cboSection, cboCourse)
        uEnableControls(True, cboSubject, cboAssessment)
        cboAssessment.Focus()
      End If
      btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.EditAction)
    End If
  End Sub
  ''' <summary>
  ''' Returns True when strTableName has a row matching strWhereClause AND the loaded key.
  ''' ExecuteScalar gives Nothing when there is no row, which does not equal 1, so the result is
  ''' False. The query runs on conSchool outside any transaction.
  ''' </summary>
  Public Function isExistingCSAssessment(ByVal strTableName As String, Optional ByVal strWhereClause As String = "1=1") As Boolean
    Dim Cmd As New OleDbCommand
    strWhereClause &= " AND CourseSubjectAssessmentId=" & courseSubjectAssessmentId
    Dim selectCmd As String = "SELECT 1 FROM " & strTableName & " Where " & strWhereClause
    If New OleDbCommand(selectCmd, conSchool).ExecuteScalar() = 1 Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Edit-time fill of all courses in the section, so the loaded course id can be selected
  ''' directly, without the empty-list reset that fillCourse does.
  ''' </summary>
  Private Sub fillEditCourse()
    cboCourse.DataSource = Nothing
    ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, , , True, , , "2", "Asc", "CourseOrder")
  End Sub

  Private Sub fillEditPart()
    cboPart.DataSource = Nothing
    ' Parts of the loaded course only, and the combo is locked while editing.
    ucboFillBySort("USAPartMaster.PartId", "PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, , , True, , , "2", "Asc", "PartOrder")
    cboPart.Enabled = False
  End Sub

  Private Sub fillEditSubject()
    cboSubject.DataSource = Nothing
    ' Subjects of the loaded course and part in SlOrder, so the stored subject id can be selected.
    ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & cboPart.SelectedValue & " AND CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, , , True, , , "2", "Asc", "SlOrder")
  End Sub


  ''' <summary>
  ''' Delete needs a loaded record. Keys from 1 to 100 are refused as predefined; -1 is exempt from
  ''' that test.
  ''' </summary>
  Private Function isValidDelete() As Boolean
    If Not editMode Then
      uMsgD("in 'New' Mode")
      Return False
    ElseIf courseSubjectAssessmentId <> -1 And courseSubjectAssessmentId <= 100 Then
      uMsgE("Deletion is not possible for predefined Course Subject")
      cboSection.Focus()
      Return False
    Else
      Return True
    End If
  End Function

  Private Sub delete(ByVal transObj As OleDbTransaction)
    ' Removes the single loaded record inside the caller's transaction.
    deleteRecords("USACourseSubjectAssessment", "CourseSubjectAssessmentId=" & courseSubjectAssessmentId, conSchool, transObj)
  End Sub

#End Region

#Region " Custom Procedures/Functions "

  ''' <summary>
  ''' Creates dsCustom.Tables(0) with Name, Condition and Id columns. Every later use of Tables(0)
  ''' depends on this running once, from init.
  ''' </summary>
  Private Sub customok()
    dsCustom.Clear()
    dsCustom.Tables.Add()
    dsCustom.Tables(0).Columns.Add("Name")
    dsCustom.Tables(0).Columns.Add("Condition")
    dsCustom.Tables(0).Columns.Add("Id")
  End Sub

  ''' <summary>
  ''' Three columns: the checkbox column, a zero-width Id column whose text listCheck and
  ''' customOKSave compare and parse, and the visible Name.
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
  ''' Rebuilds the checklist from the combo's items from index 2 on, skipping the two leading
  ''' non-data items. SubItems(1) gets item column 0 (the id) and SubItems(2) gets column 1 (the
  ''' name). Items whose id is in the stored list for Name are then ticked; a stored "4,9" ticks the
  ''' rows with ids 4 and 9.
  ''' </summary>
  Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
    ' Clearing the previous ids means that when no stored row exists for Name, nothing left from
    ' an earlier combo gets ticked.
    If Not IsNothing(arrayId) Then
      Array.Clear(arrayId, 0, arrayId.Length)
    End If
    Dim chkIndex As Integer
    lstCustom.Items.Clear()
    If cbo.Name = cboCourse.Name Then
      For i = 2 To cbo.Items.Count - 1
        Dim cItem As New ListViewItem
        cItem.SubItems.Add(cbo.Items(i)(0))
        cItem.SubItems.Add(cbo.Items(i)(1))
        lstCustom.Items.Add(cItem)
      Next
    Else
      For i = 2 To cbo.Items.Count - 1
        Dim cItem As New ListViewItem
        cItem.SubItems.Add(cbo.Items(i)(0))
        cItem.SubItems.Add(cbo.Items(i)(1))
        lstCustom.Items.Add(cItem)
      Next
    End If
    ' If several stored rows share Name, the last one wins.
    For rowIndex = 0 To dsCustom.Tables(0).Rows.Count - 1
      If dsCustom.Tables(0).Rows(rowIndex)("Name") = Name Then
        arrayId = Split(dsCustom.Tables(0).Rows(rowIndex)("Id"), ",")
      End If
    Next
    If Not IsNothing(arrayId) Then
      For chkIndex = 0 To arrayId.Length - 1
        For i = 0 To lstCustom.Items.Count - 1
          If arrayId(chkIndex) = lstCustom.Items(i).SubItems(1).Text Then
            lstCustom.Items(i).Checked = True
          End If
        Next
      Next
    End If
  End Sub

  ''' <summary>
  ''' Joins the first index entries of value with commas and appends one dsCustom row holding Name,
  ''' Condition and Id. With index 3 and value {4,7,9,…}, Id becomes "4,7,9" and Condition becomes
  ''' Name &amp; " IN(4,7,9) ". Callers run customOKSave first to set index, and contentDelete first
  ''' so only one row exists per Name.
  ''' </summary>
  Private Sub customAdd(ByVal Name As String, ByVal value As Integer())
    ' Commits pending changes so Rows.Count, used below as the new row's position, counts only
    ' live rows.
    dsCustom.AcceptChanges()
    Dim str As Integer = index - 1
    For Rowindex = 0 To str
      If Rowindex = 0 Then
        customCourseId = value(Rowindex)
      Else
        customCourseId = customCourseId & "," & value(Rowindex)
      End If
    Next
    Dim cndStr As String
    cndStr = Name & " IN(" & customCourseId & ") "
    Dim ln As Integer = dsCustom.Tables(0).Rows.Count
    dsCustom.Tables(0).Rows.Add()
    dsCustom.Tables(0).Rows(ln)("Name") = Name
    dsCustom.Tables(0).Rows(ln)("Condition") = cndStr
    dsCustom.Tables(0).Rows(ln)("Id") = customCourseId
  End Sub

  ''' <summary>
  ''' Shows the checklist just below the combo. The combo's coordinates are relative to grpCSA, so
  ''' the group box offset is added. customEnableCtrls reads ctrl, which must already be set.
  ''' </summary>
  Private Sub showSelectCustom(ByVal cbo As ComboBox)
    PnlCustom.Visible = True
    customEnableCtrls()
    PnlCustom.Focus()
    PnlCustom.Location = New Point(cbo.Left + grpCSA.Left, cbo.Top + cbo.Height + grpCSA.Top)
    PnlCustom.BringToFront()
  End Sub

  ''' <summary>
  ''' Deletes every stored row for Name, then AcceptChanges commits the removal so later row counts
  ''' and loops see only live rows.
  ''' </summary>
  Private Sub contentDelete(ByVal Name As String)
    Dim str As Integer = dsCustom.Tables(0).Rows.Count
    For Rowindex = 0 To str - 1
      If dsCustom.Tables(0).Rows(Rowindex)("Name") = Name Then
        dsCustom.Tables(0).Rows(Rowindex).Delete()
      End If
    Next
    dsCustom.AcceptChanges()
  End Sub

  ''' <summary>
  ''' strarray is sized to hold every listed item. index
  ''' ends as the number of ticked items; 0 means none were ticked.
  ''' </summary>
  Private Sub customOKSave()
    ' Sized to one more than the item count, which holds every possible tick; the clear removes
    ' ids from an earlier use.
    ReDim strarray(lstCustom.Items.Count)
    Array.Clear(strarray, 0, strarray.Length)
    index = 0
    For i = 0 To lstCustom.Items.Count - 1
      If lstCustom.Items(i).Checked = True Then
        ' Ids come from the hidden Id column and are packed in list order. With five items where
        ' the second and fourth are ticked, strarray(0) and strarray(1) get their ids and index
        ' ends at 2.
        strarray(index) = CInt(lstCustom.Items(i).SubItems(1).Text)
        index = index + 1
      End If
    Next
  End Sub

  ''' <summary>
  ''' While the panel is open, every input and button is locked except the combo that opened it, so
  ''' the other picks cannot change under the pending custom list.
  ''' </summary>
  Private Sub customEnableCtrls()
    uEnableControls(False, cboSection, cboPart, cboAssessment, txtWeightage, chkbxPromotion, dgvCourseSubjectAssmnt, txtOrder, btnSave, btnEdit, btnDelete)
    If ctrl.Name = "cboCourse" Then
      uEnableControls(False, cboSubject)
      uEnableControls(True, cboCourse)
    ElseIf ctrl.Name = "cboSubject" Then
      uEnableControls(True, cboSubject)
      uEnableControls(False, cboCourse)
    End If
  End Sub

  ''' <summary>
  ''' Returns True when, in new mode, any course/subject pair from the Tag lists already has a
  ''' USACourseFinalSetting record for the chosen assessment. With no pairs, no match or edit mode,
  ''' the function value stays False.
  ''' </summary>
  Private Function isExisitFinalAssessment() As Boolean
    Dim dttCourseSubjectAssessment As New DataTable
    Dim dttCourseFinalSetting As New DataTable
    dttCourseSubjectAssessment = getDataTable("SELECT  USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectId, Courses.CourseID FROM Courses
                       INNER JOIN (USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId =
                       USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON Courses.CourseId = 
                       USACoursePart.CourseId WHERE Courses.CourseID In ( " & cboCourse.Tag & ")" & " AND USASubjectMaster.SubjectId In ( " & cboSubject.Tag & ")", conSchool)
    ' Final settings are limited to the Tag courses and joined back to CourseSubjectId and
    ' AssessmentId for the in-memory match below.
    dttCourseFinalSetting = getDataTable("SELECT USACourseFinalSetting.CourseSubjectAssessmentId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubjectAssessment.AssessmentId
FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
        INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
WHERE  (((USACoursePart.CourseId) IN(" & cboCourse.Tag & ")));", conSchool)
    Dim drw() As DataRow
    For i = 0 To dttCourseSubjectAssessment.Rows.Count - 1
      If editMode = False Then
        drw = dttCourseFinalSetting.Select("CourseSubjectId=" & dttCourseSubjectAssessment.Rows(i)("CourseSubjectId") & "AND AssessmentId =" & cboAssessment.SelectedValue)
        If drw.Count > 0 Then
          isExisitFinalAssessment = True
          Exit For
        Else
          isExisitFinalAssessment = False
        End If
      End If
    Next
  End Function
#End Region

#Region " Controls "

  ''' <summary>
  ''' loadFlag is set only after init, so the subject handler's custom branch stays off while the
  ''' form is being built.
  ''' </summary>
  Private Sub frmCourseSubjectAssessment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      Cursor = Cursors.WaitCursor
      init()
      btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
      btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
      loadFlag = 1
      Cursor = Cursors.Default
    Catch ex As Exception
      Cursor = Cursors.Default
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' Only runs while cboSection has focus, so selections set in code during refills do not cascade.
  ''' A real section refills course, part, subject and assessment. The placeholder empties the lower
  ''' combos and ticks promotion.
  ''' </summary>
  Private Sub cboSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged
    Try
      Cursor = Cursors.WaitCursor
      If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboSection" Then
        If cboSection.SelectedValue <> -99999L And cboSection.SelectedValue <> Nothing Then
          fillCourse()
          fillPart()
          fillSubject()
          fillAssessment()
          uTxtClear(txtWeightage, txtOrder)
        Else
          fillInitCourse()
          fillInitSubject()
          fillInitPart()
          fillAssessment()
          uTxtClear(txtWeightage, txtOrder)
          chkbxPromotion.Checked = True
        End If
      End If
      Cursor = Cursors.Default
    Catch ex As Exception
      Cursor = Cursors.Default
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' Custom opens the checklist with the stored ticks. Any other course closes the panel, drops the
  ''' stored custom course list, refills part, subject and assessment, and clears the text boxes. In
  ''' both cases the grid then jumps to the first row of the chosen course.
  ''' </summary>
  Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
    Try
      Cursor = Cursors.WaitCursor
      If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboCourse" Then
        If cboCourse.SelectedValue <> -99999L And cboCourse.SelectedValue <> Nothing Then
          ' Set before showSelectCustom, because customEnableCtrls reads ctrl to decide which
          ' combo stays enabled.
          ctrl = cboCourse
          chkCustomSelectAll.Checked = False
          If cboCourse.SelectedValue = -9998L Then
            listCheck(customArray.Course, cboCourse)
            showSelectCustom(cboCourse)
            ' Tells btnCustomOK and btnCustomCancel that the course list is being edited.
            cmbString = customArray.Course
            cboCourse.Focus()
          Else
            If Not IsNothing(arrayId) Then
              Array.Clear(arrayId, 0, arrayId.Length)
            End If
            PnlCustom.Visible = False
            uEnableControls(True, cboSection, cboAssessment, chkbxPromotion, dgvCourseSubjectAssmnt, txtWeightage, btnSave, btnEdit, btnDelete, cboSubject)
            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
            contentDelete(customArray.Course)
            cboCourse.Focus()
            fillPart()
            fillSubject()
            fillAssessment()
            uTxtClear(txtWeightage, txtOrder)
            chkCustomSelectAll.Checked = False
          End If
          getFocusonCourse(cboCourse.SelectedValue)
        End If
      End If
      Cursor = Cursors.Default
    Catch ex As Exception
      Cursor = Cursors.Default
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' Part is fixed by fillPart, so a user pick here only moves focus on to subject.
  ''' </summary>
  Private Sub cboPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPart.SelectedIndexChanged
    Try
      Cursor = Cursors.WaitCursor
      If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboPart" Then
        If cboPart.SelectedValue <> -99999L And cboPart.SelectedValue <> Nothing Then
          cboSubject.Focus()
        End If
      End If
      Cursor = Cursors.Default
    Catch ex As Exception
      Cursor = Cursors.Default
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' Reacts only to user picks. The custom branch runs only while loadFlag is 1 and is guarded
  ''' against re-entry. getSubjectId then refreshes cboSubject.Tag for every real pick, so save and
  ''' validation see the current subject list.
  ''' </summary>
  Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
    Try
      If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboSubject" Then
        If cboSubject.SelectedValue <> -99999L And cboSubject.SelectedValue <> Nothing Then
          chkCustomSelectAll.Checked = False
          If loadFlag = 1 Then
            loadFlag = 0
            ctrl = cboSubject
            If cboSubject.SelectedValue = -9998L Then
              listCheck(customArray.Subject, cboSubject)
              showSelectCustom(cboSubject)
              cmbString = customArray.Subject
              cboSubject.Focus()
            Else
              If Not IsNothing(arrayId) Then
                Array.Clear(arrayId, 0, arrayId.Length)
              End If
              PnlCustom.Visible = False
              uEnableControls(True, cboAssessment, chkbxPromotion, dgvCourseSubjectAssmnt, txtWeightage, btnSave, btnEdit, btnDelete, cboSubject)
              btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
              btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
              contentDelete(customArray.Subject)
              cboSubject.Focus()
            End If
            loadFlag = 1
          End If
          getSubjectId()
          ' A single subject clears the select-all box. All or Custom clears the order, since one
          ' order applies to many subjects.
          If cboSubject.SelectedValue <> -9999L And cboSubject.SelectedValue <> -9998L And cboSubject.SelectedValue <> -99999L Then
            chkCustomSelectAll.Checked = False
          Else
            txtOrder.Text = ""
          End If

        End If
      End If
    Catch ex As Exception
      Cursor = Cursors.Default
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' Validates, then writes inside one transaction and commits. On any exception it rolls back only
  ''' if the transaction had begun, then reports the error. flagRefresh is reset first so a previous
  ''' rejected save does not block this one's refresh.
  ''' </summary>
  Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
    Dim tranObj As OleDbTransaction
    Dim TranExist As Boolean = False
    Try
      flagRefresh = False
      If isValidSave() Then
        Cursor = Cursors.WaitCursor
        ' Every query in saveCSAssessment uses this transaction on conSchool.
        tranObj = conSchool.BeginTransaction()
        TranExist = True
        saveCSAssessment(tranObj)
        tranObj.Commit()
        TranExist = False
        saveRefresh()
        cboAssessment.Focus()
        Cursor = Cursors.Default
      End If
    Catch ex As Exception
      If TranExist Then tranObj.Rollback()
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
  ''' Opens the lookup; -1 in gSelectReturnId means the user picked nothing.
  ''' </summary>
  Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
    Try
      Cursor = Cursors.WaitCursor
      selectCourseSubjectAssmnt()
      If gSelectReturnId <> -1 Then
        loadCourseSubjectDetails(gSelectReturnId)
        cboSection.Focus()
      End If
      Cursor = Cursors.Default
    Catch ex As Exception
      Cursor = Cursors.Default
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' Reloads every combo from the database before resetting, so new sections, courses or subjects
  ''' appear.
  ''' </summary>
  Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
    Try
      Cursor = Cursors.WaitCursor
      initcombo()
      refreshform()
      cboSection.Focus()
      Cursor = Cursors.Default
    Catch ex As Exception
      Cursor = Cursors.Default
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' Needs a loaded, non-predefined record and the user's confirmation. It deletes in a
  ''' transaction, rolls back on failure, and after success reloads the combos and resets the form.
  ''' </summary>
  Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
    Dim tranObj As OleDbTransaction
    Dim TranExist As Boolean = False
    Try
      If isValidDelete() Then
        If uMsgBoxDelete(cnstformCaption, cnstformCaption) Then
          Cursor = Cursors.WaitCursor
          tranObj = conSchool.BeginTransaction()
          TranExist = True
          delete(tranObj)
          tranObj.Commit()
          TranExist = False
          initcombo()
          refreshform()
          cboSection.Focus()
          Cursor = Cursors.Default
        End If
      End If
    Catch ex As Exception
      If TranExist Then tranObj.Rollback()
      Cursor = Cursors.Default
      errorTrap(ex.Message, cnstformCaption)
    End Try
  End Sub


  ''' <summary>
  ''' Draws the cxCourse, cxPartId and cxSubject columns as merged runs. It fills the background and
  ''' always draws the right border. It draws the bottom border only where the next row differs, is
  ''' blank or is the last row, and draws text only on the first row of each run. Example: course
  ''' "X" on rows 0 to 2 and "Y" on row 3 gives text on rows 0 and 3 and lines under rows 2 and 3.
  ''' </summary>
  Private Sub dgvCourseSubjectAssmnt_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvCourseSubjectAssmnt.CellPainting
    If e.ColumnIndex = cxCourse Or e.ColumnIndex = cxPartId Or e.ColumnIndex = cxSubject Then
      ' Header cells (row -1) are left to the default painting.
      If e.RowIndex = -1 Then
        Return
      End If
      Using brsh As Brush = New SolidBrush(Me.dgvCourseSubjectAssmnt.GridColor)
        Using brush As Brush = New SolidBrush(e.CellStyle.BackColor)
          Using pn As New Pen(brsh)
            e.Graphics.FillRectangle(brush, e.CellBounds)
            If e.RowIndex <> Me.dgvCourseSubjectAssmnt.Rows.Count - 1 Then
              If Me.dgvCourseSubjectAssmnt.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                If Me.dgvCourseSubjectAssmnt.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                  e.Graphics.DrawLine(pn, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                End If

              Else
                e.Graphics.DrawLine(pn, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
              End If
            Else
              e.Graphics.DrawLine(pn, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
            End If
            e.Graphics.DrawLine(pn, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)
            If e.Value IsNot Nothing Then
              ' OrElse stops row 0 from reading a row above it. The previous cell's value is
              ' compared as text.
              If e.RowIndex <= 0 OrElse Me.dgvCourseSubjectAssmnt.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                e.Graphics.DrawString(e.Value, e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
              End If
            End If
            ' Marks the cell as painted so the grid does not draw over the merged look.
            e.Handled = True
          End Using
        End Using
      End Using
    End If
  End Sub

  ''' <summary>
  ''' A click on cell content loads that row for editing, as a double-click does.
  ''' </summary>
  Private Sub dgvCourseSubjectAssmnt_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCourseSubjectAssmnt.CellContentClick
    Try
      loadCSAssessment()
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub


  ''' <summary>
  ''' Alternates white and light grey backgrounds by row index. The merged columns are skipped and
  ''' keep their default colour, so a merged run shows no stripes.
  ''' </summary>
  Private Sub dgvCourseSubjectAssmnt_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvCourseSubjectAssmnt.CellFormatting
    If e.ColumnIndex <> cxCourse And e.ColumnIndex <> cxPartId And e.ColumnIndex <> cxSubject Then
      With dgvCourseSubjectAssmnt
        If e.RowIndex Mod 2 = 0 Then
          e.CellStyle.BackColor = Color.White
        Else
          e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
        End If
      End With
    End If
  End Sub

  Private Sub dgvCourseSubjectAssmnt_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCourseSubjectAssmnt.CellDoubleClick
    Try
      Cursor = Cursors.WaitCursor
      loadCSAssessment()
      Cursor = Cursors.Default
    Catch ex As Exception
      Cursor = Cursors.Default
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  Private Sub txtOrder_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOrder.KeyPress
    ' Key filtering for the order box is left to decimalTextBox, as for weightage.
    decimalTextBox(sender, True, e)
  End Sub

  ''' <summary>
  ''' Only a user click changes weightage availability. The loaders set txtWeightage.Enabled
  ''' themselves after setting the box in code.
  ''' </summary>
  Private Sub chkbxPromotion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbxPromotion.CheckedChanged
    If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "chkbxPromotion" Then
      If chkbxPromotion.Checked = True Then
        txtWeightage.Enabled = False
      Else
        txtWeightage.Enabled = True
      End If
    End If
  End Sub

  ''' <summary>
  ''' Key value 13 is Enter. The Enter handlers move focus section, course, part, subject,
  ''' assessment, weightage, order, promotion, then Save.
  ''' </summary>
  Private Sub cboSection_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSection.KeyDown
    Try
      If e.KeyValue = 13 Then
        cboCourse.Focus()
      End If
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
    Try
      If e.KeyValue = 13 Then
        cboPart.Focus()
      End If
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  Private Sub cboPart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboPart.KeyDown
    Try
      If e.KeyValue = 13 Then
        cboSubject.Focus()
      End If
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  Private Sub cboSubject_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
    Try
      If e.KeyValue = 13 Then
        cboAssessment.Focus()
      End If
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  Private Sub txtWeightage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWeightage.KeyDown
    Try
      If e.KeyValue = 13 Then
        txtOrder.Focus()
      End If
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  Private Sub txtOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtOrder.KeyDown
    Try
      If e.KeyValue = 13 Then
        chkbxPromotion.Focus()
      End If
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  Private Sub chkbxPromotion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkbxPromotion.KeyDown
    Try
      If e.KeyValue = 13 Then
        btnSave.Focus()
      End If
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' F12 opens the assessment master as a child of MainMenu. The list here is refreshed through
  ''' update when the "&lt;ASSESSMENT&gt;" message arrives.
  ''' </summary>
  Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
    Try
      If e.KeyCode = Keys.F12 Then
        frmAssessment.MdiParent = MainMenu
        frmAssessment.Show()
        frmAssessment.BringToFront()
      ElseIf e.KeyValue = 13 Then
        txtWeightage.Focus()
      End If
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  Private Sub txtWeightage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWeightage.KeyPress
    decimalTextBox(sender, True, e)
  End Sub
  
  ''' <summary>
  ''' If some items are ticked, the stored list for cmbString is replaced. A course list then
  ''' refills part and subject, and a subject list refreshes cboSubject.Tag. With nothing ticked,
  ''' the combo falls back to All and its stored list is dropped. If select-all is ticked, the combo
  ''' ends on Custom. The panel then closes and the form is unlocked.
  ''' </summary>
  Private Sub btnCustomOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomOK.Click
    Try
      customOKSave()
      If index > 0 Then
        If cmbString = customArray.Course Then
          contentDelete(customArray.Course)
          customAdd(customArray.Course, strarray)
          fillPart()
          fillSubject()
        ElseIf cmbString = customArray.Subject Then
          contentDelete(customArray.Subject)
          customAdd(customArray.Subject, strarray)
          ' Must follow customAdd so that getSubjectId reads the newly stored selection.
          getSubjectId()
        End If
      Else
        ' No ticks gives All (-9999), which getCourseId and getSubjectId expand from the combo
        ' items.
        ctrl.SelectedValue = -9999
        If cmbString = customArray.Course Then
          contentDelete(customArray.Course)
          fillPart()
          fillSubject()
        ElseIf cmbString = customArray.Subject Then
          contentDelete(customArray.Subject)
          getSubjectId()
        End If
      End If
      If chkCustomSelectAll.Checked = True Then
        ' Select-all sets the combo to Custom (-9998). Its stored list, written above, already
        ' holds every id, and the dependents are refreshed from it.
        ctrl.SelectedValue = -9998
        If cmbString = customArray.Course Then
          fillPart()
          fillSubject()
        ElseIf cmbString = customArray.Subject Then
          getSubjectId()
        End If
      End If
      ctrl.Focus()
      PnlCustom.Visible = False
      If ctrl.Name = "cboCourse" Then
        uEnableControls(True, cboSection, cboSubject, cboAssessment, txtWeightage, chkbxPromotion, dgvCourseSubjectAssmnt, btnSave, btnEdit, btnDelete)
        btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
      ElseIf ctrl.Name = "cboSubject" Then
        uEnableControls(True, cboSection, cboCourse, cboAssessment, txtWeightage, chkbxPromotion, dgvCourseSubjectAssmnt, btnSave, btnEdit, btnDelete)
        btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
      End If
    Catch ex As Exception
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' Closes the panel and unlocks the form. If a stored list already exists for cmbString (ch = 1),
  ''' the combo keeps it. Otherwise the combo falls back to All. When dsCustom has no rows at all,
  ''' cboCourse is set to All whichever combo opened the panel.
  ''' </summary>
  Private Sub btnCustomCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomCancel.Click
    PnlCustom.Visible = False
    uEnableControls(True, cboSection, cboCourse, cboAssessment, chkbxPromotion, dgvCourseSubjectAssmnt, txtWeightage, btnSave, btnEdit, btnDelete, cboSubject)
    btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
    btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
    Dim ch, row As Integer
    If dsCustom.Tables(0).Rows.Count > 0 Then
      For row = 0 To dsCustom.Tables(0).Rows.Count - 1
        If dsCustom.Tables(0).Rows(row)(0) = cmbString Then
          ch = 1
        End If
      Next
    Else
      cboCourse.SelectedValue = -9999
    End If

    If ch = 0 Then
      ctrl.Focus()
      If cmbString = customArray.Course Then
        If ctrl.SelectedIndex = -1 Then
          contentDelete(customArray.Course)
        End If
      ElseIf cmbString = customArray.Subject Then
        If ctrl.SelectedIndex = -1 Then
          contentDelete(customArray.Subject)
        End If
      End If
      ctrl.SelectedValue = -9999
    End If
    chkCustomSelectAll.Checked = False
  End Sub

  ''' <summary>
  ''' With chkLod 0 this is a user click, so every checklist item follows the box. With chkLod 1 the
  ''' change came from lstCustom_ItemCheck and the items are left alone. chkLod is reset to 0 each
  ''' time.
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
      errorTrap(ex.Message, "Item")
    End Try
  End Sub

  ''' <summary>
  ''' Keeps the select-all box in step with the checklist. The changing item's Checked is not
  ''' updated yet, so its e.NewValue is used. Example: three items with two ticked; ticking the
  ''' third finds nothing unchecked, so select-all becomes checked. Any unchecked item clears
  ''' select-all, with chkLod set so the items are not all cleared.
  ''' </summary>
  Private Sub lstCustom_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCustom.ItemCheck
    Try
      For loopIndex As Integer = 0 To lstCustom.Items.Count - 1
        If loopIndex = e.Index Then
          If e.NewValue = CheckState.Unchecked Then
            chkLod = 1
            chkCustomSelectAll.Checked = False
            chkLod = 0
            Exit Sub
          End If
        ElseIf lstCustom.Items(loopIndex).Checked = False Then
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
#End Region

#Region "I Observer"

  ''' <summary>
  ''' Observer entry point. "&lt;ASSESSMENT&gt;" reloads the assessment combo, and other messages
  ''' are ignored. ioSubject is True only while the reload runs.
  ''' </summary>
  Public Sub update(ByVal wMsg As String, ByVal wParam As String, ByVal lParam As String, ByVal sendby As String) Implements IObserver.update
    Select Case wMsg
      Case "<ASSESSMENT>"
        ioSubject = True
        cboAssessment.DataSource = Nothing
        fillAssessment()
        ioSubject = False
    End Select
  End Sub

#End Region

End Class
