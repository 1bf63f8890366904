''' <summary>
''' Lets the user assign one of three promotion methods to each course and keeps them as rows of
''' USACoursePromotionSetting, one row per course. The grid lists the saved rows. A row is loaded
''' for editing either by double-clicking it or by choosing it through the shared frmSelect popup
''' after pressing Edit; editMode and promotionSubId then hold that state until refreshForm resets
''' it. Save decides between insert and update by the course's existing row. It refuses, or skips,
''' courses that already appear in the trial, periodic or term rank-list tables. The course combo's
''' special values -9999 and -9998 stand for the whole course list or a custom subset, picked in
''' pnlCustom and kept as comma-separated ids in dsCustom and customCourseId.
''' </summary>
Public Class frmCoursePromotionSettings
    'TITLE                   :   Course Promotion Settings

#Region "Constants"
    ''' <summary>
    ''' Used as the caption passed to changeMode, as the key for isActionAvailable permission
    ''' checks, and as the title of the delete confirmation.
    ''' </summary>
    Const cnstFormCaption = "Course Promotion Settings"
    '### Grid Initialization Constants
    Const cnstGridMinRows As Byte = 25
    '#### Column Numbers - for reference
    Const cxCoursePromotionSettingId As Byte = 0
    ''' <summary>
    ''' Columns 0, 1 and 5 carry database ids that the grid is given a width weight of 0 for;
    ''' loadPromotionSettings reads them back from the current row.
    ''' </summary>
    Const cxCourseId As Byte = 1
    Const cxSlno As Byte = 2
    Const cxCourseName As Byte = 3
    Const cxPromotionMethod As Byte = 4
    ''' <summary>
    ''' The raw stored method code, kept beside the display text in cxPromotionMethod so an edit can
    ''' pick the right radio button without parsing the label.
    ''' </summary>
    Const cxPromotionMethodId As Byte = 5


#End Region

#Region "Variables"
    ''' <summary>
    ''' False means new-record mode and True means a record is loaded. It is always set from
    ''' changeMode's return, save branches on it, and isValidDelete refuses in new mode.
    ''' </summary>
    Dim editMode As Boolean = False
    ''' <summary>
    ''' PromotionSettingId of the loaded record, or -1 after refreshForm; delete and the edit-mode
    ''' save fallback use it as their where condition.
    ''' </summary>
    Dim promotionSubId As Integer
    ''' <summary>
    ''' Snapshot of every saved (PromotionSettingId, CourseId) pair, reloaded by getAllCourse at the
    ''' start of each save to choose update over insert.
    ''' </summary>
    Dim dtCourse As New DataTable
    Dim dtUsedPromotionSettingId As New DataTable
    ''' <summary>
    ''' Its Course member is the Name key under which the course selection is stored in dsCustom and
    ''' compared with cmbString.
    ''' </summary>
    Dim clscustomarray As New clsCustomArray 'New class created for passing array
    ''' <summary>
    ''' chkLod set to 1 tells chkCustomSelectAll_CheckedChanged not to push its state to every list
    ''' item; index is the count of checked ids that customOKk put in strarray.
    ''' </summary>
    Dim chkLod, index As Integer
    ''' <summary>
    ''' Holds the ids checked in the custom list; customOKk re-dimensions it when the list has more
    ''' items than its 51 slots.
    ''' </summary>
    Dim strarray(50) As Integer
    ''' <summary>
    ''' Name key of the selection the open custom panel belongs to; btnCustomOK and btnCustomCancel
    ''' compare it with clscustomarray.Course.
    ''' </summary>
    Dim cmbString As String
    ''' <summary>
    ''' One table with Name, Condition and Id columns, created by customok; each saved custom
    ''' selection is one row whose Id is a comma-separated list.
    ''' </summary>
    Dim dsCustom As New DataSet
    ''' <summary>
    ''' The combo that opened the custom panel, so the OK and Cancel handlers can set its value and
    ''' return focus to it.
    ''' </summary>
    Dim ctrl As ComboBox
    ''' <summary>
    ''' Ids split from the saved selection row, used by listCheck to pre-check list items.
    ''' </summary>
    Dim arrayId As Array
    ''' <summary>
    ''' Comma-separated ids from the last confirmed custom selection; getCourseId copies it into
    ''' cboCourse.Tag when the combo shows -9998.
    ''' </summary>
    Dim customCourseId As String
#End Region

#Region "Starting Point"
    ' ==================================================================== FORM INITIALIZE ROUTINES
    Private Sub init()
        initForm()
    End Sub

    Private Sub initForm()
        '---Initializes Form
        'initialize form
        showTitleIcon(Me)
        initGrid()
        ' Must run before refreshForm, because refreshForm calls contentDelete, which reads
        ' dsCustom.Tables(0).
        customok()
        listLoad()
        ' Runs after initGrid, since fillGrid writes cells by the column indexes that initGrid
        ' sets up.
        refreshForm()

        cboCourse.Select()
    End Sub

    Private Sub initGrid()
        '---Initializes Data Grid

        'headers
        uDgdfillHeader(dgvCoursePromotion, {"PromotionSettingId", "CourseId", "Sl.No.", "Course", "Promotion Method", "PromotionMethodId"})

        'apply cell format
        uDgdSetColumnWidthAuto(dgvCoursePromotion, {0, 0, 0.5, 2, 2, 0})
        ' The width list above matches the six headers position by position, so any added column
        ' needs an entry in both lists.
        uDgdColumnAlign(dgvCoursePromotion, DataGridViewContentAlignment.MiddleCenter, {cxSlno})
        uDgdColumnAlign(dgvCoursePromotion, DataGridViewContentAlignment.MiddleLeft, {cxCourseName, cxPromotionMethod})
        uDgdColumnNotSortable(dgvCoursePromotion, {cxSlno, cxCourseName, cxPromotionMethod})
        With dgvCoursePromotion
            ' The course name column takes whatever width the other columns leave.
            .Columns(cxCourseName).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            'initialise grid defaults
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            ' Rows come only from fillGrid, which also adds padding rows, so users may not add or
            ' delete them.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect


            .Columns(cxSlno).ReadOnly = True
            .Columns(cxCourseName).ReadOnly = True
            .Columns(cxPromotionMethod).ReadOnly = True


        End With
    End Sub

    Private Sub fillCourse()
        '---Create Course with DataSource in List Mode only
        cboCourse.DataSource = Nothing
        ' The rest of the form treats the first two combo items as non-course entries and reads
        ' real courses from index 2 on.
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, True, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillCourseEdit()
        '---Create Course with DataSource in List Mode only
        cboCourse.DataSource = Nothing
        ' Same source as fillCourse with different flags; loadPromotionSettings calls it before
        ' setting SelectedValue so the loaded course is among the items.
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillGrid()
        '---Fills Grid with table records
        Dim dt As New DataTable
        Dim sql, sqlWhere As String

        'Fill list...
        sql = " SELECT USACoursePromotionSetting.PromotionSettingId, USACoursePromotionSetting.CourseId, Courses.Description, USACoursePromotionSetting.PromotionMethod" & vbCrLf & _
                   "                   FROM Courses INNER JOIN USACoursePromotionSetting ON Courses.CourseId = USACoursePromotionSetting.CourseId"
        ' The always-true filter leaves a place for conditions; rows come out in the
        ' Courses.CourseOrder sequence.
        sqlWhere = " WHERE 1=1 ORDER BY Courses.CourseOrder"
        dt = getDataTable(sql & sqlWhere, Nothing, Nothing)

        With dgvCoursePromotion
            .Rows.Clear()
            ' At least 25 rows are always shown; loadPromotionSettings tests the Sl.No. cell
            ' against 0 to tell these padding rows from data rows.
            .Rows.Add(cnstGridMinRows)
            For i As Integer = 0 To dt.Rows.Count - 1
                ' Grows the grid only past 25 records, e.g. 30 records add rows 25 to 29 one at a
                ' time.
                If i >= .Rows.Count Then .Rows.Add()
                .Rows(i).Cells(cxCoursePromotionSettingId).Value = dt.Rows(i)("PromotionSettingId")
                .Rows(i).Cells(cxCourseId).Value = dt.Rows(i)("CourseId")
                ' Sl.No. is the 1-based position in the result, not a stored value.
                .Rows(i).Cells(cxSlno).Value = (i + 1) 'Slno
                .Rows(i).Cells(cxCourseName).Value = dt.Rows(i)("Description")
                .Rows(i).Cells(cxPromotionMethodId).Value = dt.Rows(i)("PromotionMethod")
                ' A stored code matching none of the three members leaves the method text blank
                ' while the id column still holds the code.
                If Val(dt.Rows(i)("PromotionMethod")) = Val(genumPromotionMethod.proMtOverAll) Then
                    .Rows(i).Cells(cxPromotionMethod).Value = "OverAll"
                ElseIf Val(dt.Rows(i)("PromotionMethod")) = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                    .Rows(i).Cells(cxPromotionMethod).Value = "Internal+Terminal (Subjectwise)"
                ElseIf Val(dt.Rows(i)("PromotionMethod")) = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                    .Rows(i).Cells(cxPromotionMethod).Value = "Internal/Terminal (Subjectwise)"
                End If
            Next
            dt.Dispose()
        End With
    End Sub

    Private Sub selectPromotionSetting()
        '---Sets up the Select form to select Promotion Setting
        '----Fields in ComboBox and DataBase TABLE

        With frmSelect
            ' The popup labels codes 1, 2 and 3 with literals; they match the grid text only while
            ' those genumPromotionMethod members equal 1, 2 and 3.
            .LoadSelectDet("PromotionSettingId", "Description", "Switch(PromotionMethod =1,'OverAll',PromotionMethod =2,'Internal+Terminal (Subjectwise)',PromotionMethod =3,'Internal/Terminal (Subjectwise)')", "''", "''", "''", "''", "''", "''", "''", "''")

            'Table Join
            .currTable = "Courses INNER JOIN USACoursePromotionSetting ON Courses.CourseId = USACoursePromotionSetting.CourseId"
            .currOrderBy = "CourseOrder"
            .IsExtendedSearch = True

            ' Places the popup at a fixed offset from this form's top-left corner, sized to the
            ' grid below.
            .currLeft = Me.Location.X + 11
            .currTop = Me.Location.Y + 135
            'initialise connection
            .currConn = conSchool

            'Initialise Where Condition
            .currWhere = "1=1 "

            'Height of the Grid
            .currFormHW(dgvCoursePromotion.Height, dgvCoursePromotion.Width)
            .currCapName1 = "Course"
            .currCapName2 = "PromotionMethod"
            ' Only the first two columns get width, matching currCols = 2 (course and method).
            .currColWidth(3, 3, 0, 0, 0, 0, 0, 0, 0, 0)
            'Set No of Columns to be populated
            .currCols = 2

            'Display Form
            .ShowDialog()
        End With
    End Sub

    Private Sub loadPromotionSettings()
        '---Load and shows promotion settings based on current row of Data Grid

        If dgvCoursePromotion.CurrentRow.Cells(cxSlno).Value <> 0 Then
            ' A data row switches the form to edit mode; padding rows fall through and nothing
            ' changes.
            editMode = changeMode(Me, cnstFormCaption, True)

            '---fill master data (combos) for this synthesized key before loading it in btnEdit...
            fillCourseEdit()

            ' The id loaded here is what delete and the edit-mode save fallback use.
            promotionSubId = dgvCoursePromotion.CurrentRow.Cells(cxCoursePromotionSettingId).Value
            cboCourse.SelectedValue = dgvCoursePromotion.CurrentRow.Cells(cxCourseId).Value
            ' Any code other than the first two is shown as Internal/Terminal.
            If dgvCoursePromotion.CurrentRow.Cells(cxPromotionMethodId).Value = Val(genumPromotionMethod.proMtOverAll) Then
                rdbOverAll.Checked = True
            ElseIf dgvCoursePromotion.CurrentRow.Cells(cxPromotionMethodId).Value = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                rdbInternalAndTerminal.Checked = True
            Else
                rdbInternalOrTerminal.Checked = True
            End If

            ' Must follow the SelectedValue assignment, since the check queries the rank lists by
            ' cboCourse.SelectedValue; once rank generation has used the course, its method can't
            ' be changed.
            If isExistsInOtherTables() Then
                uEnableControls(False, cboCourse, rdbInternalAndTerminal, rdbInternalOrTerminal, rdbOverAll)
            Else
                uEnableControls(True, cboCourse, rdbInternalAndTerminal, rdbInternalOrTerminal, rdbOverAll)
            End If

            ' Set after uEnableControls, which may have just re-enabled it; a loaded record's
            ' course is never editable.
            cboCourse.Enabled = False
        End If
    End Sub
    Private Sub loadProDetails(ByVal id As Long)
        Dim dt As New DataTable
        Dim sql As String

        ' Clears the form, refills the combo and grid, and sets promotionSubId to -1 before the
        ' selected record is read.
        refreshForm()

        'Fill list...
        sql = " SELECT USACoursePromotionSetting.PromotionSettingId, USACoursePromotionSetting.CourseId,  USACoursePromotionSetting.PromotionMethod" & vbCrLf & _
                   "                   FROM USACoursePromotionSetting where PromotionSettingId=" & id

        dt = getDataTable(sql, Nothing, Nothing)
        ' An id with no row leaves the form in the new mode that refreshForm just set.
        If dt.Rows.Count > 0 Then
            editMode = changeMode(Me, cnstFormCaption, True)

            promotionSubId = dt.Rows(0)!PromotionSettingId

            cboCourse.SelectedValue = dt.Rows(0)!CourseId
            ' Same mapping as loadPromotionSettings: codes other than the first two select
            ' Internal/Terminal.
            If dt.Rows(0)!PromotionMethod = Val(genumPromotionMethod.proMtOverAll) Then
                rdbOverAll.Checked = True
            ElseIf dt.Rows(0)!PromotionMethod = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                rdbInternalAndTerminal.Checked = True
            Else
                rdbInternalOrTerminal.Checked = True
            End If

            ' Locks the course and radio buttons when the course already appears in a rank list;
            ' the course stays locked either way below.
            If isExistsInOtherTables() Then
                uEnableControls(False, cboCourse, rdbInternalAndTerminal, rdbInternalOrTerminal, rdbOverAll)
            Else
                uEnableControls(True, cboCourse, rdbInternalAndTerminal, rdbInternalOrTerminal, rdbOverAll)
            End If
            cboCourse.Enabled = False
        End If
    End Sub

    Private Sub refreshForm()
        '---Resets all controls
        fillCourse()
        fillGrid()

        pnlCustom.Visible = False
        ' -1 marks that no saved record is loaded.
        promotionSubId = -1

        ' Drops any stored custom course selection, so a fresh -9998 choice starts from an empty
        ' list.
        contentDelete(clscustomarray.Course)
        chkCustomSelectAll.Checked = False
        editMode = changeMode(Me, cnstFormCaption, False)
        ' Internal+Terminal is the default method for a new setting.
        rdbInternalAndTerminal.Checked = True
        uEnableControls(True, cboCourse, rdbInternalAndTerminal, rdbInternalOrTerminal, rdbOverAll)
        cboCourse.Focus()
    End Sub

    Private Sub getCourseId()
        ' Leaves a comma-separated list of course ids in Tag for save to split.
        cboCourse.Tag = ""
        ' All courses: items from index 2 onward are joined by their Id column, e.g. items [a, b,
        ' 4, 7, 9] give "4,7,9".
        If cboCourse.SelectedValue = -9999 Then
            Dim rowView As DataRowView
            For ind As Integer = 2 To cboCourse.Items.Count - 1
                If ind = 2 Then
                    rowView = CType(cboCourse.Items.Item(ind), DataRowView)
                    cboCourse.Tag = rowView("Id").ToString()
                Else
                    rowView = CType(cboCourse.Items.Item(ind), DataRowView)
                    cboCourse.Tag += "," & rowView("Id").ToString()
                End If
            Next
            Exit Sub
        ElseIf cboCourse.SelectedValue = -9998 Then
            ' Custom: the ids confirmed in the custom panel.
            cboCourse.Tag = customCourseId
            Exit Sub
        Else
            cboCourse.Tag = cboCourse.SelectedValue
        End If
    End Sub
    Private Sub getAllCourse()
        Dim sql As String
        ' Read fresh at every save so the update-or-insert choice sees rows added by earlier
        ' saves.
        sql = "select PromotionSettingId,CourseId from USACoursePromotionSetting"

        dtCourse = getDataTable(sql, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Collects the distinct course and setting pairs referenced by the three rank-list tables.
    ''' </summary>
    Private Function usedPromotionSettings() As DataTable
        Dim usedPromotionSettingTrl As New DataTable
        Dim usedPromotionSettingPeriodic As New DataTable
        Dim usedPromotionSettingTerm As New DataTable
        usedPromotionSettingTrl = getDataTable("SELECT DISTINCT PromotionSettingId,CourseId FROM USATrialRankList", conSchool, Nothing)
        usedPromotionSettingPeriodic = getDataTable("SELECT DISTINCT PromotionSettingId,CourseId FROM USAPeriodicRankList", conSchool, Nothing)
        ' Merge without primary keys appends rows, so a pair used in two tables appears twice;
        ' callers only test whether Select finds any row, so this is harmless.
        usedPromotionSettingPeriodic.Merge(usedPromotionSettingTrl)
        usedPromotionSettingTerm = getDataTable("SELECT DISTINCT PromotionSettingId,CourseId FROM USATermRankList", conSchool, Nothing)
        usedPromotionSettingTerm.Merge(usedPromotionSettingPeriodic)
        Return usedPromotionSettingTerm
    End Function
    Private Sub save()
        '    ---Save records...
        Dim courseRow() As DataRow
        Dim htCourseIns As New Hashtable
        Dim multipleEntries As String()
        Dim usedPromotionSetting As New DataTable
        ' Order matters: the Tag list, the dtCourse snapshot and the used set must all be current
        ' before either branch reads them.
        getCourseId()
        getAllCourse()
        usedPromotionSetting = usedPromotionSettings()
        If editMode = False Then
            ' Several courses at once, the whole list or the custom subset.
            If cboCourse.SelectedValue = -9999 Or cboCourse.SelectedValue = -9998 Then
                multipleEntries = cboCourse.Tag.Split(",")
                If multipleEntries.Length > 0 Then
                    For i As Integer = 0 To multipleEntries.Length - 1
                        htCourseIns = New Hashtable
                        ' The course's existing setting row, if any, decides between update and
                        ' insert below.
                        courseRow = dtCourse.Select("CourseId=" & multipleEntries(i))
                        htCourseIns.Add("CourseId", multipleEntries(i))

                        ' Hashtable.Add throws on a repeated key, so these three tests rely on
                        ' only one radio button being checked.
                        If rdbOverAll.Checked Then
                            htCourseIns.Add("PromotionMethod", Val(genumPromotionMethod.proMtOverAll))
                        End If
                        If rdbInternalAndTerminal.Checked Then
                            htCourseIns.Add("PromotionMethod", Val(genumPromotionMethod.proMtInternalandTerminal))
                        End If
                        If rdbInternalOrTerminal.Checked Then
                            htCourseIns.Add("PromotionMethod", Val(genumPromotionMethod.proMtInternalorTerminal))
                        End If
                        '--------code to check in the used table------
                        If Not (usedPromotionSetting.Select("CourseId=" & multipleEntries(i)).Length > 0) Then
                            ' For example, with Tag "4,7" where course 4 has setting 12 and course
                            ' 7 has none: course 4 is updated where PromotionSettingId=12 and
                            ' course 7 gets a new id from getNewId.
                            If courseRow.Length > 0 Then ''---update into database...
                                '--- update promotion method in dB
                                saveRecords("USACoursePromotionSetting", htCourseIns, "PromotionSettingId=" & courseRow(0)("PromotionSettingId"), conSchool, Nothing)
                            Else ''---insert into database...
                                htCourseIns.Add("PromotionSettingId", getNewId("PromotionSettingId", "USACoursePromotionSetting", conSchool, Nothing))
                                saveRecords("USACoursePromotionSetting", htCourseIns, "", conSchool, Nothing)
                            End If
                        End If
                    Next

                End If
            Else
                ' A course that already has a setting is updated even in new mode, so each course
                ' keeps a single setting row.
                courseRow = dtCourse.Select("CourseId=" & cboCourse.SelectedValue)
                htCourseIns.Add("CourseId", cboCourse.SelectedValue)
                If usedPromotionSetting.Select("CourseId=" & cboCourse.SelectedValue).Length > 0 Then
                    ' Returning here skips refreshForm, so the user's entries stay on screen.
                    uMsgE("Can't Save, Rank Generation already done.")
                    Exit Sub
                End If
                If rdbOverAll.Checked Then
                    htCourseIns.Add("PromotionMethod", Val(genumPromotionMethod.proMtOverAll))
                End If
                If rdbInternalAndTerminal.Checked Then
                    htCourseIns.Add("PromotionMethod", Val(genumPromotionMethod.proMtInternalandTerminal))
                End If
                If rdbInternalOrTerminal.Checked Then
                    htCourseIns.Add("PromotionMethod", Val(genumPromotionMethod.proMtInternalorTerminal))
                End If
                If courseRow.Length > 0 Then ''---update into database...
                    '--- update promotion method in dB
                    saveRecords("USACoursePromotionSetting", htCourseIns, "PromotionSettingId=" & courseRow(0)("PromotionSettingId"), conSchool, Nothing)
                Else ''---insert into database...
                    htCourseIns.Add("PromotionSettingId", getNewId("PromotionSettingId", "USACoursePromotionSetting", conSchool, Nothing))
                    saveRecords("USACoursePromotionSetting", htCourseIns, "", conSchool, Nothing)
                End If
            End If
        Else
            ' In edit mode cboCourse is disabled, so SelectedValue is the course of the loaded
            ' record.
            courseRow = dtCourse.Select("CourseId=" & cboCourse.SelectedValue)
            htCourseIns.Add("CourseId", cboCourse.SelectedValue)
            If usedPromotionSetting.Select("CourseId=" & cboCourse.SelectedValue).Length > 0 Then
                uMsgE("Can't Save, Rank Generation already done.")
                Exit Sub
            End If

            If rdbOverAll.Checked Then
                htCourseIns.Add("PromotionMethod", Val(genumPromotionMethod.proMtOverAll))
            End If
            If rdbInternalAndTerminal.Checked Then
                htCourseIns.Add("PromotionMethod", Val(genumPromotionMethod.proMtInternalandTerminal))
            End If
            If rdbInternalOrTerminal.Checked Then
                htCourseIns.Add("PromotionMethod", Val(genumPromotionMethod.proMtInternalorTerminal))
            End If
            If courseRow.Length > 0 Then ''---update into database...
                '--- update promotion method in dB
                saveRecords("USACoursePromotionSetting", htCourseIns, "PromotionSettingId=" & courseRow(0)("PromotionSettingId"), conSchool, Nothing)
            Else ''---insert into database...
                ' When dtCourse has no row for the course, the update is aimed at promotionSubId,
                ' the id loaded into the form.
                saveRecords("USACoursePromotionSetting", htCourseIns, "PromotionSettingId=" & promotionSubId, conSchool, Nothing)
            End If
        End If

        ' Returns the form to new mode with the grid reloaded; the early exits above never reach
        ' it.
        refreshForm()

    End Sub

    ''' <summary>
    ''' True when the course selected in cboCourse appears in any of the three rank-list tables.
    ''' </summary>
    Private Function isExistsInOtherTables() As Boolean
        Dim sql As String
        Dim cmd As OleDb.OleDbCommand
        Dim flag1 As Boolean = False
        sql = "SELECT 1 FROM USATrialRankList WHERE  CourseId=?"

        'fire the query and get the result...
        cmd = New OleDb.OleDbCommand(sql, conSchool)
        ' OleDb parameters are positional, so the "?" name does not matter; ExecuteScalar needs
        ' conSchool to be open at this point.
        cmd.Parameters.AddWithValue("?", cboCourse.SelectedValue)
        ' ExecuteScalar gives Nothing when no row matches, which does not equal 1.
        If cmd.ExecuteScalar = 1 Then
            isExistsInOtherTables = True
            flag1 = True
        Else
            isExistsInOtherTables = False
        End If


        sql = "SELECT 1 FROM USAPeriodicRankList WHERE  CourseId=?"

        'fire the query and get the result...
        cmd = New OleDb.OleDbCommand(sql, conSchool)
        cmd.Parameters.AddWithValue("?", cboCourse.SelectedValue)
        If cmd.ExecuteScalar = 1 Then
            isExistsInOtherTables = True
            flag1 = True
        Else
            isExistsInOtherTables = False
        End If
        sql = "SELECT 1 FROM USATermRankList WHERE  CourseId=?"

        'fire the query and get the result...
        cmd = New OleDb.OleDbCommand(sql, conSchool)
        cmd.Parameters.AddWithValue("?", cboCourse.SelectedValue)
        If cmd.ExecuteScalar = 1 Then
            isExistsInOtherTables = True
            flag1 = True
        Else
            isExistsInOtherTables = False
        End If
        ' Each query overwrites the return value, so flag1 alone carries a hit forward: a
        ' trial-list hit followed by a term-list miss still returns True.
        If flag1 = True Then
            isExistsInOtherTables = True
        Else
            isExistsInOtherTables = False
        End If
    End Function

    Private Function isValidDelete() As Boolean
        '---validates deletion of the current record

        '---validation - Begin
        If editMode = False Then
            ' New mode has no loaded record to delete.
            uMsgD("in 'New' Mode")
            isValidDelete = False
            Exit Function
        End If

        ' The check is by course, so a course whose rank lists exist cannot lose its setting.
        If isExistsInOtherTables() Then
            uMsgE("Can't Delete, Rank Generation already done.")
            isValidDelete = False
            Exit Function
        End If
        '---validation - End

        isValidDelete = True
    End Function

    Private Sub delete()
        ' Deletes by the id loaded through the grid or the Edit popup.
        deleteRecords("USACoursePromotionSetting", "PromotionSettingId=" & promotionSubId, conSchool, Nothing)
        fillGrid()
        refreshForm()
    End Sub


#End Region

#Region "Form Events"

    Private Sub frmCoursePromotionSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            '---Initializes Form
            init()

        Catch ex As Exception
            ' Any failure during initialisation is reported through errorTrap instead of stopping
            ' the form.
            errorTrap(Err.Description, "Item")
        End Try
    End Sub
    Private Sub CboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Only reacts while the user is on the combo, so values set in code during refresh,
            ' load or the panel buttons do not open the panel.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ' SelectedValue is Nothing while the combo is being rebound.
                    If cboCourse.SelectedValue <> Nothing Then
                        If cboCourse.SelectedValue <> -9998 Then
                            If cboCourse.SelectedValue <> -99999 Then
                                ' A choice other than -9998 and -99999 resets the select-all box.
                                chkCustomSelectAll.Checked = False
                            End If
                        End If
                        ' Remembered so the panel's OK and Cancel handlers know which combo to
                        ' update.
                        ctrl = cboCourse
                        If cboCourse.SelectedValue = -9998 Then
                            ' Fills the checklist from the combo and re-checks ids saved earlier,
                            ' then shows the panel, which disables the other controls.
                            listCheck(clscustomarray.Course, cboCourse)
                            showSelectCustom(cboCourse)
                            cmbString = clscustomarray.Course
                            cboCourse.Focus()
                        Else
                            If Not IsNothing(arrayId) Then Array.Clear(arrayId, 0, arrayId.Length)
                            pnlCustom.Visible = False
                            ' Enables everything, then narrows Save and Delete to the user's
                            ' permissions.
                            uEnableControls(True, rdbInternalAndTerminal, rdbInternalOrTerminal, rdbOverAll, btnSave, btnEdit, btnDelete, dgvCoursePromotion)
                            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                            ' Picking a normal course discards any stored custom selection.
                            contentDelete(clscustomarray.Course)
                            cboCourse.Focus()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try

    End Sub

    Private Sub rdbOverAll_CheckedChanged(sender As Object, e As EventArgs) Handles rdbOverAll.CheckedChanged

    End Sub

    Private Sub rdbInternalAndTerminal_CheckedChanged(sender As Object, e As EventArgs) Handles rdbInternalAndTerminal.CheckedChanged

    End Sub

    Private Sub rdbInternalOrTerminal_CheckedChanged(sender As Object, e As EventArgs) Handles rdbInternalOrTerminal.CheckedChanged

    End Sub
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            save()
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Try
            Me.Cursor = Cursors.WaitCursor '< Turn the cursor in to a wait cursor

            ' Shows the selection popup modally; its choice comes back in gSelectReturnId.
            selectPromotionSetting()

            ' -1 means the popup was closed without a selection.
            If gSelectReturnId <> -1 Then
                'Alter as per primary key field
                loadProDetails(gSelectReturnId)
                cboCourse.Focus()
            End If

            Me.Cursor = Cursors.Default '< Turn the cursor back to the default cursor
        Catch ex As Exception
            ' Restores the cursor on failure too, since the line after the call is skipped.
            Me.Cursor = Cursors.Default '< Turn the cursor back to the default cursor
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Try
            If isValidDelete() Then
                '---displays messagebox for deletion
                If uMsgBoxDelete(cnstFormCaption, " Promotion Settings of " + cboCourse.Text) Then delete()
            End If
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshForm()
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub dgvCoursePromotion_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvCoursePromotion.CellDoubleClick
        Try
            ' Padding rows are ignored inside loadPromotionSettings.
            loadPromotionSettings()
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            ' chkLod is 1 when the change came from lstCustom_ItemCheck, which only syncs the box
            ' and must not check or uncheck every item.
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked Then
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True
                    Next
                Else
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False
                    Next
                End If
            End If
            ' Reset so the next user click on the box applies to all items.
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' ItemCheck fires before the item changes, so the clicked item is judged by e.NewValue and the
    ''' others by their current Checked state.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For i As Integer = 0 To lstCustom.Items.Count - 1
                If i = e.Index Then
                    If e.NewValue = CheckState.Unchecked Then
                        chkLod = 1
                        ' chkLod is raised around this assignment so the select-all handler does
                        ' not uncheck every item.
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
            ' Reached only when every item is or will be checked, e.g. two of three already
            ' checked and the third being checked; an empty list also lands here.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            ' Fills strarray and index from the checked items.
            customOKk()
            If index > 0 Then
                If cmbString = clscustomarray.Course Then
                    ' Replaces the stored course selection with the ids just checked.
                    contentDelete(clscustomarray.Course)
                    customAdd(clscustomarray.Course, strarray)
                End If
            Else
                ' Nothing checked: the combo falls back to the whole course list.
                ctrl.SelectedValue = -9999
                contentDelete(clscustomarray.Course)
            End If
            If chkCustomSelectAll.Checked Then
                ' The OK button, not cboCourse, is active here, so these SelectedValue changes
                ' don't re-run the combo handler's panel logic.
                ctrl.SelectedValue = -9998
            End If
            ctrl.Focus()
            pnlCustom.Visible = False
            uEnableControls(True, rdbInternalAndTerminal, rdbInternalOrTerminal, rdbOverAll, btnSave, btnEdit, btnDelete, dgvCoursePromotion)
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        pnlCustom.Visible = False
        ' Cancel undoes the disabling done by showSelectCustom, with Save and Delete limited by
        ' permission.
        uEnableControls(True, rdbInternalAndTerminal, rdbInternalOrTerminal, rdbOverAll, btnSave, btnEdit, btnDelete, dgvCoursePromotion)
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Dim top As Integer
        ' top becomes 1 when a saved selection exists under cmbString; with no saved rows at all
        ' the combo falls back to the whole list.
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i)(0) = cmbString Then
                    top = 1
                End If
            Next
        Else
            cboCourse.SelectedValue = -9999
        End If
        ' Without a saved selection, a combo left with no item selected also has its course rows
        ' cleared.
        If top = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Course Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Course)
                End If
            End If
        End If
        chkCustomSelectAll.Checked = False
    End Sub
    Private Sub customOKk()
        ' Clears old ids before collecting; index is reset so btnCustomOK and customAdd read only
        ' the first index entries.
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked = True Then
                ' SubItems(1) holds the course id (the zero-width Id column). strarray is grown
                ' above so that every list item has a slot.
                strarray(index) = lstCustom.Items(i).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub
    Private Sub customok()
        ' Clear removes rows, not tables, so each call adds another table; the rest of the form
        ' only reads Tables(0).
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For r As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                ' Rows whose Name matches are deleted, and AcceptChanges afterwards commits the
                ' removal.
                If dsCustom.Tables(0).Rows(r)("Name") = Name Then
                    dsCustom.Tables(0).Rows(r).Delete()
                End If
            Next
            dsCustom.AcceptChanges()
        End If
    End Sub
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        dsCustom.AcceptChanges()
        ' Joins the first index ids, e.g. value {4, 7, 9} with index 3 gives "4,7,9", and the
        ' condition Name & " IN(4,7,9) ".
        For j As Integer = 0 To index - 1
            If j = 0 Then
                customCourseId = value(j)
            Else
                customCourseId = customCourseId & "," & value(j)
            End If
        Next
        Dim condition As String = Name & " IN(" & customCourseId & ") "
        Dim nRow As Integer = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(nRow)("Name") = Name
        dsCustom.Tables(0).Rows(nRow)("Condition") = condition
        ' getCourseId reads customCourseId rather than this stored copy; listCheck reads this Id
        ' column to re-check items.
        dsCustom.Tables(0).Rows(nRow)("Id") = customCourseId
    End Sub
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then Array.Clear(arrayId, 0, arrayId.Length)
        ' Rebuilds the list each time the panel opens, so it always reflects the combo's current
        ' items.
        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            For row As Integer = 2 To cbo.Items.Count - 1
                Dim item As New ListViewItem()
                ' Column 0 of each combo row becomes SubItems(1), the hidden Id column that
                ' customOKk reads, and column 1 becomes the visible name.
                item.SubItems.Add(cbo.Items(row)(0))
                item.SubItems.Add(cbo.Items(row)(1))
                lstCustom.Items.Add(item)
            Next
        Else
            For row As Integer = 2 To cbo.Items.Count - 1
                Dim item As New ListViewItem()
                item.SubItems.Add(cbo.Items(row)(0))
                item.SubItems.Add(cbo.Items(row)(1))
                lstCustom.Items.Add(item)
            Next
        End If
        For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                ' Only the saved selection under this Name is re-applied.
                arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")
            End If
        Next
        If Not IsNothing(arrayId) Then
            For i As Integer = 0 To arrayId.Length - 1
                For j As Integer = 0 To lstCustom.Items.Count - 1
                    ' Ids are matched as text against the hidden Id column.
                    If arrayId(i) = lstCustom.Items(j).SubItems(1).Text Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        ' Other controls stay disabled until OK or Cancel re-enables them.
        uEnableControls(False, rdbInternalAndTerminal, rdbInternalOrTerminal, rdbOverAll, btnSave, btnEdit, btnDelete, dgvCoursePromotion)
        pnlCustom.Focus()
        ' Converts the combo's position inside grpSchool to form coordinates, e.g. a combo at (10,
        ' 20) with height 21 in a group at (5, 40) puts the panel at (15, 81).
        pnlCustom.Location = New Point(cbo.Left + grpSchool.Left, cbo.Top + cbo.Height + grpSchool.Top)
        pnlCustom.BringToFront()
    End Sub
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        ' Item text fills this checkbox column, so ids and names go in SubItems(1) and
        ' SubItems(2).
        lstCustom.Columns.Add("Select", 18)
        ' Zero width hides the course id while keeping it readable as SubItems(1).
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub
#End Region
    
End Class
