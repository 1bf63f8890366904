' Lets a user set one display order and weightage for an assessment type across every subject of
' the chosen courses, limited to part gcnstPart1Id. The section, course and part combo boxes
' cascade. fillCourse loads the courses, and fillPart writes the comma-separated course id list
' into cboCourse.Tag. fillAssessment, fillGrid, LoadGrid and save all read that Tag, so fillPart
' must run before them. A custom course pick opens PnlCustom, and its checked ids are kept as a
' Name/Condition/Id row in dsCustom; double-clicking a grid row loads it for editing, and Save
' writes the values to every matching USACourseSubjectAssessment row.
Imports System.Data.OleDb

Public Class frmSetAssessmentTypeOrder
    Const cnstformCaption As String = "Set Assessment Type Order"
    ''' <summary>
    ''' Minimum number of rows fillGrid shows: it adds 25 blank rows before filling, so short result
    ''' sets still fill the grid.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' Grid column indices: 0 holds the assessment id, 1 the short name and 2 the order.
    ''' </summary>
    Const cxAssessmentId As Byte = 0
    Const cxAssessmentName As Byte = 1
    Const cxAssessmentOrder As Byte = 2
    ''' <summary>
    ''' True after a grid row is double-clicked; saveRefresh then rebuilds the course and part lists
    ''' and reselects their previous values.
    ''' </summary>
    Dim editMode As Boolean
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
    ''' Ids checked in PnlCustom, written by customOKk from index 0 with their count left in index;
    ''' customAdd reads only the first index entries.
    ''' </summary>
    Dim strarray(50) As Integer
    Dim cntArray(1) As Integer
    Dim txtVl As Integer
    Dim cntCont As Integer
    Dim membCnt As Integer
    Dim rowchecknum As Integer
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
    ''' <summary>
    ''' Holds one table with Name, Condition and Id columns, created in customok. Each row records
    ''' one custom selection, and fillPart reads Condition from the last row.
    ''' </summary>
    Dim dsCustom As DataSet = New DataSet
    ''' <summary>
    ''' Ids from the saved dsCustom row, split on commas by listCheck so matching list items can be
    ''' ticked again.
    ''' </summary>
    Dim arrayId As Array
    ''' <summary>
    ''' Name of the selection the custom panel is open for; the panel buttons compare it with
    ''' clscustomarray.Course and clscustomarray.Subject.
    ''' </summary>
    Dim cmbString As String
    Dim cmbsubString As String
    Dim loadState As Integer
    ''' <summary>
    ''' Set to 1 while lstCustom_ItemCheck clears the select-all box, so
    ''' chkCustomSelectAll_CheckedChanged does not then uncheck every item.
    ''' </summary>
    Dim chkLod As Integer
    ''' <summary>
    ''' Combo box that opened the custom panel. customEnableCtrls and the panel buttons read its
    ''' Name, so it must be set before showSelectCustom runs.
    ''' </summary>
    Dim ctrl As ComboBox
    Dim clscustomarray As clsCustomArray = New clsCustomArray
    Dim flagRefresh As Boolean = False
    Private SelectedCourseSubjectAssTypeId As Integer

    ''' <summary>
    ''' Order matters: customok must create dsCustom's table before refreshform, because refreshform
    ''' calls contentDelete, which indexes Tables(0).
    ''' </summary>
    Private Sub init()
        initform()
        customok()
        listLoad()
        refreshform()
    End Sub
    ''' <summary>
    ''' Returns the form to a blank add state. The value -1 marks that no existing record is loaded,
    ''' the saved custom course and subject rows are dropped, and the combos go back to -99999,
    ''' which isValidSave treats as no selection.
    ''' </summary>
    Private Sub refreshform()
        'Refresh form
        courseSubjectAssessmentId = -1
        cboSection.Select()
        uTxtClear(txtWeightage, txtOrder)
        PnlCustom.Visible = False
        uEnableControls(True, cboSection, cboCourse, cboPart, txtOrder, cboAssessment, txtWeightage, btnSave)
        chkCustomSelectAll.Checked = False
        contentDelete(clscustomarray.Course)
        contentDelete(clscustomarray.Subject)
        cboAssessment.SelectedValue = -99999

        cboCourse.SelectedValue = -99999
        cboSection.SelectedValue = -99999
        dgvCourseSubjectAssmntOrder.Rows.Clear()
        ' changeMode returns the edit flag, here False. Save is re-enabled only if
        ' isActionAvailable allows the save action for this form.
        editMode = changeMode(Me, cnstformCaption, False)
        btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
    End Sub
    Private Sub saveRefresh()
        'Refresh form
        Dim lCourseid As Integer
        Dim lPartId As Integer
        ' Runs after a save while flagRefresh is False. In edit mode the course and part ids are
        ' read before fillCourse clears the data source, then put back. fillPart runs between them
        ' and recomputes cboCourse.Tag, so fillGrid reloads the same courses with the new orders.
        If flagRefresh = False Then
            PnlCustom.Visible = False
            uEnableControls(True, cboSection, cboCourse, txtOrder, txtWeightage, cboAssessment, btnSave)

            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
            uTxtClear(txtWeightage, txtOrder)
            cboAssessment.SelectedValue = -99999
            If editMode = True Then
                lCourseid = cboCourse.SelectedValue
                lPartId = cboPart.SelectedValue
                fillCourse()

                cboCourse.SelectedValue = lCourseid

                fillPart()

                cboPart.SelectedValue = lPartId
                cboAssessment.Focus()
            End If
            fillGrid()
            courseSubjectAssessmentId = -1
            editMode = changeMode(Me, cnstformCaption, False)
        End If
    End Sub
    ''' <summary>
    ''' fillInitCourse and fillInitPart bind through a WHERE 1=2 filter, which matches no rows, so
    ''' both lists start empty until a section is chosen.
    ''' </summary>
    Private Sub initcombo()
        fillSection()
        fillInitCourse()
        fillInitPart()
        fillAssessment()
    End Sub

    Private Sub initform()
        showTitleIcon(Me)
        initcombo()
        initGrid()
    End Sub

    Private Sub fillSection()

        cboSection.DataSource = Nothing
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, , , , , , , , "SlOrder")

    End Sub
    Private Sub fillInitCourse()

        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses where 1=2 ", cboCourse, conSchool)

    End Sub
    Private Sub fillInitPart()

        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.Description", "USAPartMaster WHERE 1=2", cboPart, conSchool)
        cboPart.Enabled = True
    End Sub
    ''' <summary>
    ''' Loads the courses of the selected section, ordered by CourseOrder. getCourseId and listCheck
    ''' read courses from index 2, so a count of 2 means none were found, and the list is then
    ''' rebound empty.
    ''' </summary>
    Private Sub fillCourse()

        cboCourse.DataSource = Nothing
        ucboFillBySort("Courses.CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, True, True, False, , , , , "CourseOrder")

        If (cboCourse.Items.Count = 2) Then
            fillInitCourse()
        End If
    End Sub
    ''' <summary>
    ''' Finds part gcnstPart1Id among the parts linked to the current course choice, after
    ''' getCourseId has set cboCourse.Tag. For -9999 it uses every listed course. For -9998 it uses
    ''' the Condition text of the last dsCustom row, for example the name followed by IN(3,7) as
    ''' built by customAdd. Any other value uses that single course.
    ''' </summary>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        If (cboCourse.Items.Count = 2) Then
            fillInitPart()
            Exit Sub
        End If
        getCourseId()
        If cboCourse.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId WHERE USAPartMaster.PartId = " & gcnstPart1Id & " And  USACoursePart.CourseId In (" & cboCourse.Tag & ")", cboPart, conSchool, , , , , , , , "PartOrder")
        ElseIf cboCourse.SelectedValue = -9998 Then
            ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId WHERE USAPartMaster.PartId = " & gcnstPart1Id & " And  " & dsCustom.Tables(0).Rows(dsCustom.Tables(0).Rows.Count - 1)("Condition"), cboPart, conSchool, , , , , , , , "PartOrder")
        Else
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId WHERE USAPartMaster.PartId = " & gcnstPart1Id & " And CourseId =" & cboCourse.SelectedValue, cboPart, conSchool, , , , , , , , "PartOrder")
        End If
        ' Both outcomes lock the part box once any part is found. When none is found, -99999 is
        ' selected and the box stays enabled, so isValidSave reports that no part is set.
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
    ''' Lists each assessment type attached to a subject of the selected part in the courses held in
    ''' cboCourse.Tag, so fillPart must already have set the Tag.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        If cboPart.SelectedValue = -99999 Then
            ucboFillBySort("AssessmentId", "AssessmentName", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool)
        Else
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE  PartId=" & cboPart.SelectedValue & " AND CourseId IN(" & cboCourse.Tag & ")", cboAssessment, conSchool)
        End If

    End Sub
    ''' <summary>
    ''' Builds the comma-separated course id list in cboCourse.Tag. For -9999 it joins the Id of
    ''' every item from index 2 on; for example, items with ids 4, 6 and 9 give "4,6,9". For -9998
    ''' it copies customCourseId, and otherwise it holds the single selected id.
    ''' </summary>
    Private Sub getCourseId()
        cboCourse.Tag = ""
        If cboCourse.SelectedValue = -9999 Then
            Dim dr As DataRowView
            For iRow = 2 To cboCourse.Items.Count - 1
                If iRow = 2 Then
                    dr = cboCourse.Items(iRow)
                    cboCourse.Tag = dr("Id").ToString
                Else
                    dr = cboCourse.Items(iRow)
                    cboCourse.Tag += "," + dr("Id").ToString
                End If
            Next
        ElseIf cboCourse.SelectedValue = -9998 Then
            cboCourse.Tag = customCourseId
        Else
            cboCourse.Tag = cboCourse.SelectedValue
        End If
    End Sub
    Private Sub initGrid()

        uDgdfillHeader(dgvCourseSubjectAssmntOrder, "AssessmentId", "Assessment Type", "Order")

        uDgdSetColumnWidthAuto(dgvCourseSubjectAssmntOrder, 0, 1.5, 1)

        ' The first call aligns both the order and name columns left; the second then sets the
        ' order column to centre, so only the name stays left-aligned.
        udgdColumnAlign(dgvCourseSubjectAssmntOrder, DataGridViewContentAlignment.MiddleLeft, cxAssessmentOrder, cxAssessmentName)
        udgdColumnAlign(dgvCourseSubjectAssmntOrder, DataGridViewContentAlignment.MiddleCenter, cxAssessmentOrder)
        udgdColumnNotSortable(dgvCourseSubjectAssmntOrder, cxAssessmentId, cxAssessmentOrder, cxAssessmentName)

        With dgvCourseSubjectAssmntOrder
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' Order and name are read-only in the grid; they are changed through txtOrder after a
            ' double-click.
            .Columns(cxAssessmentOrder).ReadOnly = True
            .Columns(cxAssessmentName).ReadOnly = True
        End With

    End Sub
    ''' <summary>
    ''' Does nothing for -9999 and -9998, so the grid fills only for a single course; the combo
    ''' handlers clear it for the other two choices. The query returns distinct name, order and id
    ''' rows, so one assessment with different orders in different subjects comes back more than
    ''' once.
    ''' </summary>
    Sub fillGrid()
        If cboCourse.SelectedValue <> -9999 Then
            If cboCourse.SelectedValue <> -9998 Then
                Dim dt As DataTable = New DataTable

                Dim oledbCmd As OleDbConnection = Nothing
                dt = getDataTable("SELECT DISTINCT USAAssessmentMaster.AssessmentShort, USACourseSubjectAssessment.AssessmentOrder,USACourseSubjectAssessment.AssessmentId" & vbCrLf &
            "FROM Courses INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON Courses.CourseId = USACoursePart.CourseId" & vbCrLf &
            "WHERE (((USACoursePart.PartId)=" & gcnstPart1Id & ") AND (USACoursePart.CourseId IN (" & cboCourse.Tag & ")) AND ((Courses.SectionID)=" & cboSection.SelectedValue & "))" & vbCrLf &
        "        ORDER BY   USACourseSubjectAssessment.AssessmentOrder", oledbCmd)

                ' Collapses duplicate ids. When two rows share an id, the first keeps it with
                ' order 0 and the second is removed, and a blank row is appended so the row count
                ' and loop bounds stay the same. Example: id 5 with orders 1 and 3 gives one id 5
                ' row with order 0. The appended rows have DBNull ids and are passed over by the
                ' IsDBNull checks.
                For i = 0 To dt.Rows.Count - 1
                    For jj = 0 To dt.Rows.Count - 1
                        For ii = 0 To dt.Rows.Count - 1
                            If Not IsDBNull(dt.Rows(jj)("AssessmentId")) Then
                                If Not IsDBNull(dt.Rows(ii)("AssessmentId")) Then
                                    If dt.Rows(jj)("AssessmentId") = dt.Rows(ii)("AssessmentId") And jj <> ii Then
                                        dt.Rows(jj)("AssessmentOrder") = 0
                                        dt.Rows.RemoveAt(ii)
                                        dt.Rows.Add()
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    Next
                Next
                With dgvCourseSubjectAssmntOrder
                    .Rows.Clear()
                    ' Starts from 25 blank rows and adds one more for each data row beyond them.
                    .Rows.Add(cnstGridMinRows)
                    For iRow = 0 To dt.Rows.Count - 1
                        If iRow >= .Rows.Count Then
                            .Rows.Add()
                        End If

                        If Not IsDBNull(dt.Rows(iRow)("AssessmentOrder")) Then
                            ' Order 0, as set by the duplicate pass above, shows as an empty cell,
                            ' while the row's id and name are still filled in.
                            If dt.Rows(iRow)("AssessmentOrder") = 0 Then
                                .Rows(iRow).Cells(cxAssessmentOrder).Value = Nothing
                            Else
                                .Rows(iRow).Cells(cxAssessmentOrder).Value = dt.Rows(iRow)("AssessmentOrder")
                            End If
                        End If
                        .Rows(iRow).Cells(cxAssessmentId).Value = dt.Rows(iRow)("AssessmentId")
                        .Rows(iRow).Cells(cxAssessmentName).Value = dt.Rows(iRow)("AssessmentShort")
                    Next
                    dt.Dispose()
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the double-clicked row into the edit fields. The row's id selects the assessment, and
    ''' ConsiderPromotion then decides which rows supply the weightage. If more than one distinct
    ''' value is found across the chosen courses, the rows are filtered to 'Y'; otherwise the single
    ''' value found is used.
    ''' </summary>
    Private Sub LoadGrid()
        Dim filter As String = " And 1=1"


        cboAssessment.SelectedValue = dgvCourseSubjectAssmntOrder.CurrentRow.Cells(cxAssessmentId).Value

        Dim dt3 As DataTable = getDataTable("SELECT DISTINCT USACourseSubjectAssessment.ConsiderPromotion, USACourseSubjectAssessment.AssessmentId" & vbCrLf &
        "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf &
        "WHERE ((USACoursePart.CourseId IN (" & cboCourse.Tag & ")) AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "));", conSchool)

        If dt3.Rows.Count > 1 Then
            filter = filter + " And ConsiderPromotion='Y'"
        ElseIf dt3.Rows(0)("ConsiderPromotion") = "Y" Then
            filter = filter + " And ConsiderPromotion='Y'"
        ElseIf dt3.Rows(0)("ConsiderPromotion") = "N" Then
            filter = filter + " And ConsiderPromotion='N'"
        End If

        Dim dt2 As DataTable = getDataTable(" Select  USACourseSubjectAssessment.Weightage, USACourseSubjectAssessment.AssessmentId" & vbCrLf &
        "        From Courses INNER Join (USACoursePart INNER Join (USACourseSubject INNER Join (USAAssessmentMaster INNER Join USACourseSubjectAssessment On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON Courses.CourseId = USACoursePart.CourseId" & vbCrLf &
        "        Where (((USACoursePart.PartId) = " & gcnstPart1Id & ") And (USACoursePart.CourseId IN (" & cboCourse.Tag & ")) And ((Courses.SectionID)=" & cboSection.SelectedValue & ")) AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ")" & filter, conSchool)

        ' Shows row 0's weightage when it is not null, then clears the box if any two non-null
        ' weightages differ. For example, 20 and 20 keep "20", while 20 and 25 leave it empty so a
        ' shared value must be typed.
        If dt2.Rows.Count > 0 Then
            If Not IsDBNull(dt2.Rows(0)("Weightage")) Then
                txtWeightage.Text = dt2.Rows(0)("Weightage")
            End If
            For iRow = 0 To dt2.Rows.Count - 1
                If Not IsDBNull(dt2.Rows(iRow)("Weightage")) Then

                    For kRow = 0 To dt2.Rows.Count - 1
                        If Not IsDBNull(dt2.Rows(kRow)("Weightage")) Then
                            If dt2.Rows(iRow)("Weightage") <> dt2.Rows(kRow)("Weightage") Then
                                txtWeightage.Text = ""
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
        End If


        ' The order comes from the grid cell, so a duplicate shown blank loads as an empty order.
        ' Locking the combos keeps fixed the selection that save will update.
        txtOrder.Text = dgvCourseSubjectAssmntOrder.CurrentRow.Cells(cxAssessmentOrder).Value
        uEnableControls(False, cboAssessment, cboCourse, cboSection, cboPart)

    End Sub
    ''' <summary>
    ''' Checks the selections and text boxes in form order and focuses the first one missing; -99999
    ''' counts as no selection. Because blank weightage and order are rejected here, save always
    ''' receives text in both boxes.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If cboSection.SelectedValue = -99999 Then
            uMsgE("Select Section")
            cboSection.Focus()
            isValidSave = False
            Exit Function
        End If
        If cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            isValidSave = False
            Exit Function
        End If
        If cboPart.SelectedValue = -99999 Then
            uMsgE("Part Is Not Set For this Course")
            cboPart.Focus()
            isValidSave = False
            Exit Function
        End If
        If cboAssessment.SelectedValue = -99999 Then
            uMsgE("Select Assessment Type")
            cboAssessment.Focus()
            isValidSave = False
            Exit Function
        End If
        If String.IsNullOrWhiteSpace(txtWeightage.Text) = True Then
            uMsgE("Enter Weightage")
            txtWeightage.Focus()
            isValidSave = False
            Exit Function
        End If
        If String.IsNullOrWhiteSpace(txtOrder.Text) = True Then
            uMsgE("Enter Order")
            txtOrder.Focus()
            isValidSave = False
            Exit Function
        End If
        isValidSave = True

    End Function
    ''' <summary>
    ''' Updates every USACourseSubjectAssessment row for the chosen assessment, part and Tag
    ''' courses, each by its own CourseSubjectAssessmentId, so all subjects of those courses get the
    ''' same order and weightage.
    ''' </summary>
    Private Sub save()
        Dim dt As New DataTable
        dt = getDataTable("Select USACourseSubjectAssessment.*" & vbCrLf &
                  "                  FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf &
                 "                  WHERE (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "));", conSchool)

        For iRow = 0 To dt.Rows.Count - 1

            Dim fields As New Hashtable
            Dim condition As New Hashtable

            If txtOrder.Text = "" Then
                fields.Add("AssessmentOrder", 0)
            Else
                ' Val reads the leading number, so "2.5" gives 2.5 and "3x" gives 3.
                fields.Add("AssessmentOrder", Val(txtOrder.Text))
            End If

            If txtWeightage.Text.Trim = "" Then
                fields.Add("Weightage", 0)
            Else
                fields.Add("Weightage", Val(txtWeightage.Text))

            End If

            saveRecords("USACourseSubjectAssessment", fields, "CourseSubjectAssessmentId =" & dt.Rows(iRow)("CourseSubjectAssessmentId"), conSchool)

        Next

    End Sub
    ''' <summary>
    ''' Collects the Id of each checked list item into strarray and leaves the count in index, which
    ''' btnCustomOK_Click tests and customAdd uses as the length.
    ''' </summary>
    Private Sub customOKk()
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)

        index = 0
        For j As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(j).Checked Then
                ' SubItems(1) is the hidden Id column. strarray is grown above to hold every checked id.
                strarray(index) = CInt(lstCustom.Items(j).SubItems(1).Text)
                index += 1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Creates the working table in dsCustom with text columns Name, Condition and Id.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    ''' <summary>
    ''' Sets up lstCustom as a headerless details list with a checkbox column, a zero-width Id
    ''' column and a Name column. listCheck adds sub-items in the same order.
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
    ''' Fills the checklist from the combo's items from index 2 onward: column 0 becomes the Id
    ''' sub-item and column 1 the Name. It then ticks again the ids saved in the dsCustom row with
    ''' the given name; if several rows share that name, the last one is used.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        Dim li As ListViewItem
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If

        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            For iRow = 2 To cbo.Items.Count - 1
                li = New ListViewItem
                li.SubItems.Add(cbo.Items(iRow)(0))
                li.SubItems.Add(cbo.Items(iRow)(1))
                lstCustom.Items.Add(li)
            Next
        Else
            For iRow = 2 To cbo.Items.Count - 1
                li = New ListViewItem
                li.SubItems.Add(cbo.Items(iRow)(0))
                li.SubItems.Add(cbo.Items(iRow)(1))
                lstCustom.Items.Add(li)
            Next
        End If

        For jj = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(jj)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(jj)("Id"), ",") 'convert string to array
            End If
        Next
        If Not IsNothing(arrayId) Then
            For ii = 0 To arrayId.Length - 1
                For jjnow = 0 To lstCustom.Items.Count - 1
                    If arrayId(ii) = lstCustom.Items(jjnow).SubItems(1).Text Then
                        lstCustom.Items(jjnow).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Joins the first index ids into customCourseId and stores a row holding that list and its
    ''' filter text. For example, ids 3 and 7 give Id "3,7" and a Condition of the name followed by
    ''' " IN(3,7) ". Its one caller invokes it only when index is above 0, so iRow 0 always replaces
    ''' the previous list.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        Dim row As Integer
        Dim Condition As String
        dsCustom.AcceptChanges()
        For iRow = 0 To index - 1
            If iRow = 0 Then
                customCourseId = value(iRow)
            Else
                customCourseId += "," & value(iRow)
            End If
        Next


        Condition = Name + " IN(" + customCourseId + ") "

        row = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(row)("Name") = Name
        dsCustom.Tables(0).Rows(row)("Condition") = Condition
        dsCustom.Tables(0).Rows(row)("Id") = customCourseId
    End Sub
    ''' <summary>
    ''' Shows the checklist panel just under the combo. grpCSA's offset is added because the combo's
    ''' position is measured inside grpCSA.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        PnlCustom.Visible = True
        customEnableCtrls()
        PnlCustom.Focus()
        PnlCustom.Location = New Point(cbo.Left + grpCSA.Left, cbo.Top + cbo.Height + grpCSA.Top)
        PnlCustom.BringToFront()
    End Sub
    ''' <summary>
    ''' Removes every dsCustom row with this Name. AcceptChanges commits the deletions, so later row
    ''' counts and fillPart's last-row lookup no longer see them.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        For j As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(j)("Name") = Name Then
                dsCustom.Tables(0).Rows(j).Delete()
            End If
        Next
        dsCustom.AcceptChanges()
    End Sub
    ''' <summary>
    ''' While the panel is open every other input is locked, but the course combo stays usable when
    ''' it opened the panel.
    ''' </summary>
    Private Sub customEnableCtrls()
        uEnableControls(False, cboSection, cboPart, cboAssessment, txtWeightage, txtOrder, btnSave)
        If ctrl.Name = "cboCourse" Then
            uEnableControls(True, cboCourse)
        ElseIf ctrl.Name = "cboSubject" Then
            uEnableControls(False, cboCourse)
        End If
    End Sub
    ''' <summary>
    ''' loadState is set to 1 only after init completes without an exception.
    ''' </summary>
    Private Sub frmSetAssessmentTypeOrder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            init()
            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
            loadState = 1
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub



    ''' <summary>
    ''' The ActiveControl check limits the cascade to changes the user makes; selections set in code
    ''' while another control has focus do not reload the lists. A real section reloads courses,
    ''' parts and assessments, and clearing it rebinds empty lists.
    ''' </summary>
    Private Sub cboSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboSection" Then

                    If cboSection.SelectedValue <> -99999 And cboSection.SelectedValue <> Nothing Then
                        fillCourse()

                        If cboCourse.SelectedValue = -9999 Then
                            dgvCourseSubjectAssmntOrder.Rows.Clear()
                        End If
                        fillPart()
                        fillAssessment()
                        uTxtClear(txtWeightage, txtOrder)
                    Else

                        fillInitCourse()
                        fillInitPart()
                        fillAssessment()
                        uTxtClear(txtWeightage, txtOrder)
                    End If

                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' -9998 opens the custom checklist instead of loading data. Any other real course drops the
    ''' saved custom course row, then reloads parts (which sets cboCourse.Tag), assessments and the
    ''' grid. The grid is emptied afterwards for -9999 and -9998, since fillGrid does not show
    ''' combined courses.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
                        ctrl = cboCourse

                        chkCustomSelectAll.Checked = False
                        If cboCourse.SelectedValue = -9998 Then
                            listCheck(clscustomarray.Course, cboCourse)
                            showSelectCustom(cboCourse)
                            cmbString = clscustomarray.Course
                            cboCourse.Focus()
                        Else
                            If Not IsNothing(arrayId) Then
                                Array.Clear(arrayId, 0, arrayId.Length)
                            End If
                            PnlCustom.Visible = False
                            uEnableControls(True, cboSection, cboAssessment, txtWeightage, btnSave, txtOrder)
                            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
                            contentDelete(clscustomarray.Course)

                            cboCourse.Focus()
                            fillPart()
                            fillAssessment()
                            uTxtClear(txtWeightage, txtOrder)
                            chkCustomSelectAll.Checked = False


                            fillGrid()
                        End If


                        If cboCourse.SelectedValue = -9999 Then
                            dgvCourseSubjectAssmntOrder.Rows.Clear()

                        ElseIf cboCourse.SelectedValue = -9998 Then
                            dgvCourseSubjectAssmntOrder.Rows.Clear()

                        End If
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A real part only moves focus to the assessment box.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboPart" Then
                    If cboPart.SelectedValue <> -99999 And cboPart.SelectedValue <> Nothing Then
                        cboAssessment.Select()
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Both numeric boxes pass each keystroke to decimalTextBox.
    ''' </summary>
    Private Sub txtWeightage_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtWeightage.KeyPress
        Try
            decimalTextBox(txtWeightage, True, e)
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Alternates white and light grey by row index (row 0 white, row 1 grey), except in the name
    ''' column, which keeps its own style.
    ''' </summary>
    Private Sub dgvCourseSubjectAssmntOrder_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvCourseSubjectAssmntOrder.CellFormatting
        If e.ColumnIndex = cxAssessmentName Then Exit Sub
        With dgvCourseSubjectAssmntOrder
            If e.RowIndex Mod 2 = 0 Then
                e.CellStyle.BackColor = Color.White
            Else
                e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Only rows holding an assessment id switch the form to edit mode and load into the fields.
    ''' </summary>
    Private Sub dgvCourseSubjectAssmntOrder_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCourseSubjectAssmntOrder.CellDoubleClick
        If dgvCourseSubjectAssmntOrder.CurrentRow Is Nothing Then Exit Sub
        If dgvCourseSubjectAssmntOrder.CurrentRow.Cells(cxAssessmentId).Value <> Nothing Then
            editMode = changeMode(Me, cnstformCaption, True)
            LoadGrid()
        End If
    End Sub

    ''' <summary>
    ''' After saving, the open frmCourseSubjectAssessment, reached through its default instance,
    ''' reloads its grid so it shows the new order and weightage.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If isValidSave() = True Then
                save()
                saveRefresh()
                If (Application.OpenForms().OfType(Of frmCourseSubjectAssessment).Any) Then
                    frmCourseSubjectAssessment.fillGrid()
                End If

            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try

    End Sub

    Private Sub txtOrder_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtOrder.KeyPress
        Try
            decimalTextBox(txtOrder, True, e)
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshform()
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Close()
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The KeyDown handlers move focus on Enter through section, course, part, assessment,
    ''' weightage, order and finally Save.
    ''' </summary>
    Private Sub cboSection_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSection.KeyDown
        Try

            If e.KeyValue = Keys.Enter Then
                cboCourse.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboPart.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                txtWeightage.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub txtWeightage_KeyDown(sender As Object, e As KeyEventArgs) Handles txtWeightage.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                txtOrder.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub txtOrder_KeyDown(sender As Object, e As KeyEventArgs) Handles txtOrder.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Select()
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' customOKk fills strarray and index first. With at least one id, the course row in dsCustom
    ''' is replaced and the parts are reloaded for it. With none, the combo returns to -9999 and the
    ''' row is dropped. If select-all is ticked, the combo is set to -9998 and the grid emptied.
    ''' Closing the panel re-enables the inputs, with Save again gated by isActionAvailable.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            customOKk()
            If index > 0 Then
                If cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    customAdd(clscustomarray.Course, strarray)
                    fillPart()
                End If

            Else
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    fillPart()
                End If

            End If
            If chkCustomSelectAll.Checked = True Then
                ctrl.SelectedValue = -9998
                If cmbString = clscustomarray.Course Then
                    fillPart()
                    dgvCourseSubjectAssmntOrder.Rows.Clear()
                ElseIf cmbString = clscustomarray.Subject Then

                End If
            End If
            ctrl.Focus()
            PnlCustom.Visible = False
            If ctrl.Name = "cboCourse" Then
                uEnableControls(True, cboSection, cboAssessment, txtWeightage, txtOrder, btnSave)
                btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
            ElseIf ctrl.Name = "cboSubject" Then
                uEnableControls(True, cboSection, cboCourse, cboAssessment, txtOrder, txtWeightage, btnSave)
                btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the panel without keeping the new checks. If no dsCustom row exists for the open
    ''' selection, the combo reverts to -9999, and the custom row is dropped when nothing is
    ''' selected. An existing row leaves the earlier custom pick in place. When the table is empty,
    ''' cboCourse is also set to -9999 directly.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        Dim found As Integer
        PnlCustom.Visible = False
        uEnableControls(True, cboSection, cboCourse, cboAssessment, txtWeightage, txtOrder, btnSave)
        btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For jj As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(jj)(0) = cmbString Then
                    found = 1
                End If
            Next
        Else
            cboCourse.SelectedValue = -9999

        End If

        If found = 0 Then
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
        chkCustomSelectAll.Checked = False
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so the item being changed is judged by
    ''' e.NewValue and the others by Checked. Any unticked item clears select-all while chkLod is 1,
    ''' so the other items stay ticked. When all items are ticked, select-all is set.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For dd As Integer = 0 To lstCustom.Items.Count - 1
                If dd = e.Index Then

                    If e.NewValue = CheckState.Unchecked Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    If Not lstCustom.Items(dd).Checked Then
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
            errorTrap(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ticks or clears every item to match the box, except while chkLod is 1; chkLod is reset to 0
    ''' afterwards in either case.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For dd As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(dd).Checked = True
                    Next
                Else
                    For dd As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(dd).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub
End Class
