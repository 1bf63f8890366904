' Maintains the links between courses and parts in the USACoursePart table, each with a grading
' scale and an entry method code of "M" or "G". The grid lists every link, and a record is loaded
' for editing either from a grid double-click or from the shared select dialog, which sets
' editMode and CoursePartId. Saving validates the combos, then writes inside one transaction for a
' single course, for every course in the section, or for a checked subset chosen in the custom
' panel. That subset is kept as a comma list in CboCourse.Tag. The handlers share form-level
' state: CoursePartId, editMode, CboCourse.Tag, ctrl, index/strarray and the chkLod guard flag.
Imports System.Data.OleDb

Public Class frmCoursePart

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Used as the window caption for changeMode and as the key passed to isActionAvailable, so the
    ''' permission checks for save, edit and delete are looked up under this text.
    ''' </summary>
    Private Const cnstFormCaption As String = "Course Part"
    'Controls(dgvCoursePart)Index  
    Private Const cxCoursePartId As Byte = 0
    Private Const cxGradeTypeId As Byte = 1
    Private Const cxSectionId As Byte = 2
    Private Const cxCourseId As Byte = 3
    Private Const cxPartId As Byte = 4
    Private Const cxEntryMethod As Byte = 8
    Private Const cxGradeType As Byte = 7
    Private Const cxCourse As Byte = 5
    Private Const cxPart As Byte = 6


#End Region

    ''' <summary>
    ''' True while a loaded link is being edited. It picks the insert or update branch in save and
    ''' changes which checks isValidSave and isValidDelete apply.
    ''' </summary>
    Private editMode As Boolean
    Private dt As DataTable = New DataTable()
    ''' <summary>
    ''' Set to -1 by both refresh routines to mean no loaded record. It is also overwritten as a
    ''' side effect of isExistingRecord1 on a match and by getNewUnreservedId during save, so after
    ''' a save it holds the last id written.
    ''' </summary>
    Private CoursePartId As Long
    ''' <summary>
    ''' Guard flag: while it is 1, chkCustomSelectAll_CheckedChanged ignores the change. Code sets
    ''' it around programmatic changes to the select-all box so that unticking the box does not
    ''' untick every list item.
    ''' </summary>
    Private chkLod As Integer
    ''' <summary>
    ''' Holds one table with Name, Condition and Id columns; btnCustomCancel_Click compares column 0
    ''' of its rows against cmbString.
    ''' </summary>
    Private dsCustom As DataSet = New DataSet()
    Private flagload As Integer
    ''' <summary>
    ''' The combo that the custom panel was opened for. CboCourse_SelectedIndexChanged sets it, and
    ''' the custom OK and Cancel buttons set its value and focus it, so it has to be set before
    ''' either button is clicked.
    ''' </summary>
    Private ctrl As ComboBox
    ''' <summary>
    ''' Number of checked ids that customOKk wrote into strarray; customAdd reads only the first
    ''' index entries.
    ''' </summary>
    Private index As Integer
    ''' <summary>
    ''' Declared with 51 slots (0 to 50); customOKk reallocates it when the list holds more items
    ''' than that.
    ''' </summary>
    Private strarray(50) As Integer
    Private customArray As clsCustomArray = New clsCustomArray()
    ''' <summary>
    ''' Name of the list the custom panel is showing, set to customArray.Course when the panel
    ''' opens; the OK handler only builds the course tag when it still matches.
    ''' </summary>
    Private cmbString As String
    Private arrayId As Array
    ''' <summary>
    ''' Course selected at the last save. initComboForSave reselects it after reloading the course
    ''' list, so the form stays on the same course for the next entry.
    ''' </summary>
    Private OldCourseId As Long


    ''' <summary>
    ''' Order matters here. customok creates dsCustom's table before anything can read Tables(0),
    ''' and listLoad defines the list columns before listCheck adds items with sub-items.
    ''' refreshForm then loads the combos and the grid.
    ''' </summary>
    Private Sub init()
         
        initForm()
        customok()
        listLoad()
        refreshForm()


    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Loads one link by id through a join of Courses, USAPartMaster and USACoursePart, and copies
    ''' it into the combos and radio buttons. If no row matches, the form is left exactly as it was:
    ''' editMode and CoursePartId do not change. On a match, the form switches to edit mode and the
    ''' Save button is gated by the edit permission rather than the save permission.
    ''' </summary>
    Private Sub loadCoursePart(ByVal currentID As Long)
        Dim strSQL As String
        Dim cmdAll As New OleDb.OleDbCommand
        Dim adpAll As New OleDb.OleDbDataAdapter
        Dim dsAll As DataSet = New DataSet

        strSQL = "SELECT USAPartMaster.Description as Part, GradeTypeId,EntryMethod,Courses.Description as Course,Courses.CourseId,Courses.SectionID,USACoursePart.PartId,USACoursePart.CoursePartId FROM Courses INNER JOIN (USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId) ON Courses.CourseId = USACoursePart.CourseId WHERE CoursePartId= " & currentID & " ORDER BY Courses.CourseOrder, USAPartMaster.PartOrder"

        cmdAll = New OleDbCommand(strSQL, conSchool)
        adpAll = New OleDbDataAdapter(cmdAll)
        adpAll.Fill(dsAll)

        If dsAll.Tables(0).Rows.Count > 0 Then
            ' The section has to be set first, because fillEditCourse filters the course list by
            ' cboSection.SelectedValue. The course can only be selected once that list is filled.
            cboSection.SelectedValue = dsAll.Tables(0).Rows(0).Item("SectionID")
            fillEditCourse()
            CboCourse.SelectedValue = dsAll.Tables(0).Rows(0).Item("CourseId")
            cboPart.SelectedValue = dsAll.Tables(0).Rows(0).Item("PartId")
            cboGradingScale.SelectedValue = dsAll.Tables(0).Rows(0).Item("GradeTypeId")
            ' The table stores the code "G" or "M". Any value other than "G" falls through to mark
            ' entry.
            If dsAll.Tables(0).Rows(0).Item("EntryMethod") = "G" Then
                rbGradeEntry.Checked = True
                rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
            Else
                rbMark.Checked = True
                rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
            End If
            editMode = changeMode(Me, cnstFormCaption, True)
            CoursePartId = dsAll.Tables(0).Rows(0).Item("CoursePartId")
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If


    End Sub

    ''' <summary>
    ''' Rebinds the course combo to the courses of the currently selected section, ordered by
    ''' CourseOrder. DataSource is cleared first so the combo is released from its previous binding
    ''' before it is filled again.
    ''' </summary>
    Private Sub fillEditCourse()
        CboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, CboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    ''' <summary>
    ''' Sets up three columns: a narrow one that shows the check boxes, a zero-width Id column and a
    ''' Name column. listCheck adds two sub-items per item, so SubItems(1) holds the id and
    ''' SubItems(2) holds the name.
    ''' </summary>
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 160)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None

    End Sub

    ''' <summary>
    ''' Returns the form to new-record mode. It clears CoursePartId, reloads every combo, rebuilds
    ''' and refills the grid, resets the entry method to mark and re-applies the save and delete
    ''' permissions. Focus then goes to the section combo.
    ''' </summary>
    Private Sub refreshForm()
        pnlCustom1.Visible = False
        uEnableControls(True, cboSection, cboPart, cboGradingScale, btnDelete, btnEdit, btnSave, rbGradeEntry, rbMark, dgvCoursePart)
        CoursePartId = -1
        initCombo()
        editMode = changeMode(Me, cnstFormCaption, False)
        clrGrid()

        chkCustomSelectAll.Checked = False
        ' Clearing the tag matters because save treats any non-Nothing Tag as a list of course ids
        ' and writes only to those courses.
        CboCourse.Tag = Nothing
        fillGrid()
        cboGradingScale.Enabled = True
        CboCourse.Enabled = True
        cboPart.Enabled = True
        cboSection.Enabled = True
        rbMark.Checked = True
        rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
        rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbGradeEntry.Enabled = True
        rbMark.Enabled = True

        cboSection.Enabled = True

        cboSection.Select()

        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' Runs after a successful save. Unlike refreshForm, it keeps the chosen section and reselects
    ''' the saved course through initComboForSave. Focus goes to the part combo, so the user can add
    ''' another part for the same course straight away.
    ''' </summary>
    Private Sub refreshFormForSave()
        pnlCustom1.Visible = False
        uEnableControls(True, cboSection, cboPart, cboGradingScale, btnDelete, btnEdit, btnSave, rbGradeEntry, rbMark, dgvCoursePart)
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        CoursePartId = -1
        initComboForSave()
        editMode = changeMode(Me, cnstFormCaption, False)
        clrGrid()

        fillGrid()
        cboGradingScale.Enabled = True
        CboCourse.Enabled = True
        cboPart.Enabled = True
        cboSection.Enabled = True
        rbMark.Checked = True
        rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
        rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbGradeEntry.Enabled = True
        rbMark.Enabled = True

        cboSection.Enabled = True

        cboPart.Select()

    End Sub

    ''' <summary>
    ''' Clears every binding, then fills sections, parts and grading scales. The course combo is
    ''' reduced to a single --SELECT-- entry until a section is chosen.
    ''' </summary>
    Private Sub initCombo(Optional ByVal wMsg As String = "")
        cboSection.DataSource = Nothing
        CboCourse.DataSource = Nothing
        cboPart.DataSource = Nothing
        cboGradingScale.DataSource = Nothing
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        ' Items can only be edited directly because DataSource was set to Nothing above; a bound
        ' ComboBox does not allow changes to its Items collection.
        CboCourse.Items.Clear()
        CboCourse.Items.Add("--SELECT--")
        CboCourse.SelectedItem = "--SELECT--"

        ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "USAPartMaster.PartOrder", Nothing)
        ' DISTINCT over the inner join with USAGradeMaster lists only grade types that have at
        ' least one grade row, and lists each of them once.
        ucboFillBySort("DISTINCT USAGradeTypeMaster.GradeTypeId", "GradeTypeName", "USAGradeTypeMaster INNER JOIN USAGradeMaster ON USAGradeTypeMaster.GradeTypeId = USAGradeMaster.GradeTypeId", cboGradingScale, conSchool, False, False, True, False, False, "2", "Asc", "GradeTypeName", Nothing)
        
    End Sub

    ''' <summary>
    ''' Reloads the course list for the section that is still selected, using the same fill flags as
    ''' the section-change handler. It then restores OldCourseId and reloads parts and grading
    ''' scales.
    ''' </summary>
    Private Sub initComboForSave(Optional ByVal wMsg As String = "")
        cboPart.DataSource = Nothing
        cboGradingScale.DataSource = Nothing
        CboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses where SectionID=" & cboSection.SelectedValue, CboCourse, conSchool, True, True, False, False, False, "2", "Asc", "CourseOrder", Nothing)
        CboCourse.SelectedValue = CInt(OldCourseId)
        ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "USAPartMaster.PartOrder", Nothing)
        ucboFillBySort("DISTINCT USAGradeTypeMaster.GradeTypeId", "GradeTypeName", "USAGradeTypeMaster INNER JOIN USAGradeMaster ON USAGradeTypeMaster.GradeTypeId = USAGradeMaster.GradeTypeId", cboGradingScale, conSchool, False, False, True, False, False, "2", "Asc", "GradeTypeName", Nothing)

    End Sub

    ''' <summary>
    ''' Builds the table that btnCustomCancel_Click reads. Clear removes rows only, and Tables.Add
    ''' appends another table on each call, so Tables(0) stays the first table built.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub

    ''' <summary>
    ''' Rebuilds the grid's columns through initGrid, adds one blank row and makes the display
    ''' columns read-only. fillGrid then clears the rows again and pads the grid.
    ''' </summary>
    Private Sub clrGrid()
        With dgvCoursePart
            .Columns.Clear()
            .Rows.Clear()
            initGrid()
            .Rows.Add()
            .Columns(cxCoursePartId).ReadOnly = True
            .Columns(cxCourse).ReadOnly = True
            .Columns(cxPart).ReadOnly = True
            .Columns(cxGradeType).ReadOnly = True
            .Columns(cxEntryMethod).ReadOnly = True

        End With
    End Sub

    ''' <summary>
    ''' Blank padding rows hold Nothing in the id cell, and Visual Basic compares Nothing as 0, so
    ''' double-clicking an empty row loads nothing. Otherwise the section is set before
    ''' fillEditCourse, for the same reason as in loadCoursePart.
    ''' </summary>
    Private Sub loadCoursePartfromGrid()
        If dgvCoursePart.CurrentRow.Cells(cxCoursePartId).Value <> 0 Then
            editMode = changeMode(Me, cnstFormCaption, True)
            CoursePartId = dgvCoursePart.CurrentRow.Cells(cxCoursePartId).Value
            cboSection.SelectedValue = dgvCoursePart.CurrentRow.Cells(cxSectionId).Value
            fillEditCourse()
            CboCourse.SelectedValue = dgvCoursePart.CurrentRow.Cells(cxCourseId).Value
            cboPart.SelectedValue = dgvCoursePart.CurrentRow.Cells(cxPartId).Value
            cboGradingScale.SelectedValue = dgvCoursePart.CurrentRow.Cells(cxGradeTypeId).Value
            ' The grid holds the display text made by fillGrid's Switch, so this branch compares
            ' "Grade Entry" rather than the stored code "G".
            If dgvCoursePart.CurrentRow.Cells(cxEntryMethod).Value = "Grade Entry" Then
                rbGradeEntry.Checked = True
                rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
            Else

                rbMark.Checked = True
                rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                
            End If
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub

    ''' <summary>
    ''' Returns whether any row matches the WHERE clause, joining the command to the caller's
    ''' transaction when one is given. Because strTableName is pasted straight after FROM, callers
    ''' can pass a join. On a match, the first row's CoursePartId is copied into the form's
    ''' CoursePartId, and save relies on that for its mark check and update.
    ''' </summary>
    Public Function isExistingRecord1(ByVal strTableName As String, Optional ByVal strWhereClause As String = "1=1", Optional ByRef sqlTran As OleDb.OleDbTransaction = Nothing) As Boolean
        Dim strSQL As String
        Dim cmdExist As New OleDb.OleDbCommand
        Dim adpExist As OleDb.OleDbDataAdapter
        Dim dsExist As DataSet = New DataSet

        If Not IsNothing(sqlTran) Then
            cmdExist.Transaction = sqlTran
        End If

        strSQL = "SELECT * FROM " & strTableName & " Where " & strWhereClause

        cmdExist.CommandText = strSQL
        cmdExist.Connection = conSchool
        adpExist = New OleDbDataAdapter(cmdExist)
        adpExist.Fill(dsExist)

        adpExist.Dispose()

        If dsExist.Tables(0).Rows.Count > 0 Then
            ' Assigning the string to the Long field converts it implicitly; for example "105"
            ' becomes 105.
            CoursePartId = dsExist.Tables(0).Rows(0).Item("CoursePartId").ToString
            isExistingRecord1 = True
        Else
            isExistingRecord1 = False
        End If

    End Function

    ''' <summary>
    ''' The nine widths and the nine header names line up one for one, and the header order fixes
    ''' the cx column constants. Only Course is left-aligned, and the four visible columns are made
    ''' non-sortable.
    ''' </summary>
    Private Sub initGrid()

        Dim colWidths() As Double = {0, 0, 0, 0, 0, 2, 4, 2, 2}
        With dgvCoursePart
            uDgdfillHeader(dgvCoursePart, "CoursePartId", "GradeTypeId", "SectionId", "CourseId", "PartId", "Course", "Part", "Grading Scale", "Entry Method")
            uDgdSetColumnWidthAuto(dgvCoursePart, colWidths)
            udgdColumnAlign(dgvCoursePart, DataGridViewContentAlignment.MiddleLeft, cxCourse)
            udgdColumnNotSortable(dgvCoursePart, cxCourse, cxPart, cxGradeType, cxEntryMethod)
            ' Bold header font, built from the control default font.
            dgvCoursePart.ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font(Control.DefaultFont, System.Drawing.FontStyle.Bold)
        End With
    End Sub

    ''' <summary>
    ''' Reads every link, sorted by course order and then part order. The Access Switch function
    ''' turns the stored M/G code into display text, and Part is PartName followed by two spaces and
    ''' Description. Sorting by course keeps each course's rows next to each other, which the
    ''' Course-column painting relies on to merge them.
    ''' </summary>
    Private Sub fillGrid()
        Dim strSQL As String
        dt = New DataTable()
        strSQL = "SELECT USAPartMaster.PartName +'  '+ USAPartMaster.Description As Part,SectionID,Switch(EntryMethod ='M','Mark Entry',EntryMethod ='G','Grade Entry' ) AS EntryMethod,USAGradeTypeMaster.GradeTypeId, Courses.Description as Course, USACoursePart.CoursePartId,GradeTypeName,Courses.CourseID,USAPartMaster.PartId FROM USAPartMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USAGradeTypeMaster ON USACoursePart.GradeTypeId = USAGradeTypeMaster.GradeTypeId) ON USAPartMaster.PartId = USACoursePart.PartId"
        strSQL = strSQL & " ORDER BY Courses.CourseOrder, USAPartMaster.PartOrder"

        dt = getDataTable(strSQL, Nothing, Nothing)
        dgvCoursePart.Rows.Clear()
        ' Pads the grid to 20 rows so it looks full even with few links. The loop adds a row for
        ' each record beyond those: with 3 links, rows 0 to 2 are filled and the rest stay blank;
        ' with 25 links, 5 rows are added.
        dgvCoursePart.Rows.Add(20)

        Dim count As Integer
        For count = 0 To dt.Rows.Count - 1
            If count >= dgvCoursePart.Rows.Count Then
                dgvCoursePart.Rows.Add()
            End If
            dgvCoursePart.Rows(count).Cells(cxCoursePartId).Value = dt.Rows(count).Item("CoursePartId")
            dgvCoursePart.Rows(count).Cells(cxPart).Value = dt.Rows(count).Item("Part").ToString
            dgvCoursePart.Rows(count).Cells(cxCourse).Value = dt.Rows(count).Item("Course").ToString

            dgvCoursePart.Rows(count).Cells(cxEntryMethod).Value = dt.Rows(count).Item("EntryMethod").ToString
            dgvCoursePart.Rows(count).Cells(cxGradeType).Value = dt.Rows(count).Item("GradeTypeName").ToString

            ' Id values are stored as strings; getFocusonCourse converts the CourseId cell back
            ' with CInt.
            dgvCoursePart.Rows(count).Cells(cxGradeTypeId).Value = dt.Rows(count).Item("GradeTypeId").ToString
            dgvCoursePart.Rows(count).Cells(cxCourseId).Value = dt.Rows(count).Item("CourseID").ToString
            dgvCoursePart.Rows(count).Cells(cxPartId).Value = dt.Rows(count).Item("PartId").ToString
            dgvCoursePart.Rows(count).Cells(cxSectionId).Value = dt.Rows(count).Item("SectionID").ToString
        Next
    End Sub

    ''' <summary>
    ''' Writes one or more USACoursePart rows inside the caller's transaction. There are three
    ''' paths: a custom subset of courses from CboCourse.Tag, every course in the combo when its
    ''' value is -9999, or the single selected course. For each course, the code looks up an
    ''' existing course/part link. A new row is inserted only in new mode when no link exists.
    ''' Otherwise the existing link is updated, unless trial marks already exist for it, in which
    ''' case that course is left untouched.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDb.OleDbTransaction)
        Dim hshCoursePart As Hashtable = New Hashtable()
        Dim dtCourseSub As DataTable = New DataTable()
        Dim EntryMethod As Char
        Dim IsExistUsaCoursePart As Boolean
        Dim IsExistMark As Boolean
        Dim count As Integer
        ' In edit mode the tag is dropped, so an edit never takes the multi-course tag path below.
        If editMode = True Then
            CboCourse.Tag = Nothing
        End If
        If rbGradeEntry.Checked = True Then
            EntryMethod = "G"
        Else
            EntryMethod = "M"
        End If

        ' Saved before writing so refreshFormForSave can reselect the course. On the all-courses
        ' path this is -9999 itself.
        OldCourseId = CboCourse.SelectedValue

        ' The hashtable maps column names to values for saveRecords. saveRecords is called with an
        ' empty condition for a new row and with a CoursePartId condition to change an existing
        ' one.
        hshCoursePart.Add("PartId", cboPart.SelectedValue)
        hshCoursePart.Add("GradeTypeId", cboGradingScale.SelectedValue)
        hshCoursePart.Add("EntryMethod", strSQL(EntryMethod))
        If CboCourse.Tag IsNot Nothing Then
            ' Loads all course ids and filters them with DataTable.Select using the tag as an IN
            ' list. For example, the tag "4, 9" keeps the rows for courses 4 and 9; ids that are
            ' no longer in Courses simply produce no row.
            Dim CourseListFromTheBox As DataRow() = getDataTable("SELECT CourseID FROM Courses", conSchool, tranObj).Select("CourseID IN (" & CboCourse.Tag & ")")
            For count = 0 To CourseListFromTheBox.Count - 1
                IsExistUsaCoursePart = False
                IsExistMark = False
                ' Remove comes before Add because Hashtable.Add throws on a duplicate key, while
                ' Remove of a missing key does nothing.
                hshCoursePart.Remove("CourseId")
                hshCoursePart.Add("CourseId", CourseListFromTheBox(count).Item("CourseID"))
                ' This lookup must run before the mark check below. A match loads the existing
                ' link's id into CoursePartId, which the mark check and the update then use. With
                ' no match, the mark check is skipped.
                If isExistingRecord1("USACoursePart", "CourseId=" & CourseListFromTheBox(count).Item("CourseID") & " And PartId=" & cboPart.SelectedValue, tranObj) = True Then
                    IsExistUsaCoursePart = True
                Else
                    IsExistUsaCoursePart = False
                End If

                If IsExistUsaCoursePart = True AndAlso isExistingRecord1("USATrialMarkEntry INNER JOIN USACourseSubject ON USACourseSubject.CourseSubjectId=USATrialMarkEntry.CourseSubjectId", "USACourseSubject.CoursePartId =" & CoursePartId, tranObj) = True Then
                    IsExistMark = True
                Else
                    IsExistMark = False
                End If

                ' Worked cases: new mode with no link inserts a row under a fresh id; an existing
                ' link with no marks updates that link through the id the lookup loaded; an
                ' existing link with marks is skipped. In edit mode with no link, the row under
                ' the loaded CoursePartId is updated.
                If editMode = False And IsExistUsaCoursePart = False And IsExistMark = False Then
                    hshCoursePart.Remove("CoursePartId")
                    CoursePartId = getNewUnreservedId("CoursePartId ", "USACoursePart", conSchool, tranObj)
                    hshCoursePart.Add("CoursePartId", CoursePartId)
                    saveRecords("USACoursePart", hshCoursePart, "", conSchool, tranObj)

                Else
                    If IsExistMark = False Then
                        ' The key is removed so it is not part of the updated column set; the row
                        ' is found through the condition instead.
                        hshCoursePart.Remove("CoursePartId")
                        saveRecords("USACoursePart", hshCoursePart, "CoursePartId=" & CoursePartId, conSchool, tranObj)
                    End If
                End If
            Next
            ' Leaves here so the all-courses and single-course paths below do not write the same
            ' links a second time.
            Exit Sub
        End If

        ' Walks the combo's entries from index 2, skipping the two set entries at the top, and
        ' reads each course id from the bound row's Id column. Per course it applies the same
        ' insert, update or skip rules as the tag path.
        If CboCourse.SelectedValue = -9999 Then
            For count = 2 To CboCourse.Items.Count - 1
                hshCoursePart.Remove("CourseId")
                Dim xx As DataRowView = CboCourse.Items.Item(count)
                hshCoursePart.Add("CourseId", xx.Item("Id"))
                If isExistingRecord1("USACoursePart", "CourseId=" & xx.Item("Id") & " And PartId=" & cboPart.SelectedValue, tranObj) = True Then
                    IsExistUsaCoursePart = True
                Else
                    IsExistUsaCoursePart = False
                End If

                ' If the link lookup failed, AndAlso skips this query, so the CoursePartId left
                ' over from an earlier course is not used for the mark check.
                If IsExistUsaCoursePart = True AndAlso isExistingRecord1("USATrialMarkEntry INNER JOIN USACourseSubject On USACourseSubject.CourseSubjectId=USATrialMarkEntry.CourseSubjectId", "USACourseSubject.CoursePartId =" & CoursePartId, tranObj) = True Then
                    IsExistMark = True
                Else
                    IsExistMark = False
                End If  

                If editMode = False And IsExistUsaCoursePart = False And IsExistMark = False Then
                    hshCoursePart.Remove("CoursePartId")
                    CoursePartId = getNewUnreservedId("CoursePartId ", "USACoursePart", conSchool, tranObj)
                    hshCoursePart.Add("CoursePartId", CoursePartId)
                    saveRecords("USACoursePart", hshCoursePart, "", conSchool, tranObj)
                Else
                    If IsExistMark = False Then
                        hshCoursePart.Remove("CoursePartId")
                        saveRecords("USACoursePart", hshCoursePart, "CoursePartId=" & CoursePartId, conSchool, tranObj)
                    End If

                End If

            Next
        Else
            ' The single-course path makes no mark check. In new mode, isValidSave has already
            ' rejected a course/part pair that exists. In edit mode, the update uses the
            ' CoursePartId loaded when the record was opened, unless this lookup overwrote it with
            ' a match.
            If isExistingRecord1("USACoursePart", "CourseId=" & CboCourse.SelectedValue & " And PartId=" & cboPart.SelectedValue, tranObj) = True Then
                IsExistUsaCoursePart = True
            Else
                IsExistUsaCoursePart = False
            End If

            ' On this path CourseId has not been added yet, so a plain Add is enough.
            hshCoursePart.Add("CourseId", CboCourse.SelectedValue)
            If editMode = False And IsExistUsaCoursePart = False Then
                hshCoursePart.Remove("CoursePartId")
                CoursePartId = getNewUnreservedId("CoursePartId ", "USACoursePart", conSchool, tranObj)
                hshCoursePart.Add("CoursePartId", CoursePartId)

                saveRecords("USACoursePart", hshCoursePart, "", conSchool, tranObj)
            Else
                hshCoursePart.Remove("CoursePartId")
                saveRecords("USACoursePart", hshCoursePart, "CoursePartId=" & CoursePartId, conSchool, tranObj)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure shows a message, focuses the offending control
    ''' and returns False. In new mode the course may stay unchosen, but a section whose course
    ''' combo holds only its two set entries is rejected. Ids up to 100 cannot be modified in edit
    ''' mode. The duplicate check applies only when a specific course is chosen.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If cboSection.SelectedValue = -99999 Then
            uMsgI("Select Section")
            cboSection.Select()
            isValidSave = False

        ElseIf CboCourse.Items.Count = 2 And editMode = False Then
            uMsgI("No course is set for this section")
            CboCourse.Select()
            isValidSave = False
        ElseIf editMode = True And CboCourse.SelectedValue = -99999 Then
            uMsgI("Select Course")
            CboCourse.Select()
            isValidSave = False
        ElseIf cboPart.SelectedValue = -99999 Then
            uMsgI("Select Part")
            cboPart.Select()
            isValidSave = False
        ElseIf cboGradingScale.SelectedValue = -99999 Then
            uMsgI("Select Grading Scale")
            cboGradingScale.Select()
            isValidSave = False
        ElseIf isValidGradingScale() Then
            uMsgE("Set Grading scale of Min% and Max % using Grade")
            btnSave.Focus()
            isValidSave = False
        ElseIf CoursePartId <= 100 And editMode = True Then

            uMsgE("Modification Is Not possible For predefined Course Part")
            isValidSave = False

        ElseIf CboCourse.SelectedValue <> -9999 And CboCourse.SelectedValue <> -9998 Then
            ' Excludes the link being edited, so saving it with the same course and part does not
            ' count as a duplicate; in new mode CoursePartId is -1 and any existing link matches.
            ' On a match, isExistsCourse has already copied that link's grading scale and entry
            ' method into the form, and those fields are reset below.
            If isExistsCourse("USACoursePart", "CoursePartId<>" & CoursePartId & "And ") = True Then
                uMsgE("Course Part already exists")
                cboPart.SelectedValue = -99999
                cboGradingScale.SelectedValue = -99999
                cboPart.Select()
                rbMark.Checked = True
                rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                isValidSave = False
            Else
                isValidSave = True
            End If
        Else
            isValidSave = True
        End If
    End Function

    ''' <summary>
    ''' Applies only when the part is gcnstPart1Id. ExecuteScalar returns Nothing when no grade of
    ''' the chosen type has both a minimum and a maximum percentage, and in that case the function
    ''' returns True; for any other part it returns False.
    ''' </summary>
    Private Function isValidGradingScale() As Boolean
        If cboPart.SelectedValue = gcnstPart1Id Then
            Dim strSQL As String = "SELECT 1 From USAGradeMaster Where (((USAGradeMaster.MinPercentage) Is Not Null) And ((USAGradeMaster.MaxPercentage) Is Not Null) And ((USAGradeMaster.GradeTypeId) =" & cboGradingScale.SelectedValue & ")) "
            Dim cmd As New OleDb.OleDbCommand
            cmd = New OleDb.OleDbCommand(strSQL, conSchool)
            If cmd.ExecuteScalar Is Nothing Then
                isValidGradingScale = True
            Else
                isValidGradingScale = False

            End If
        Else
            isValidGradingScale = False
        End If
    End Function

    ''' <summary>
    ''' Scans the CourseId column for the first row with the given id, skipping blank padding rows.
    ''' It selects that row and scrolls it to the top. The cells hold strings, so CInt turns "12"
    ''' into 12 for the comparison; when no row matches, the selection is simply cleared.
    ''' </summary>
    Private Sub getFocusonCourse(ByVal courseId As Integer)
        dgvCoursePart.ClearSelection()
        Dim findVal As Integer = courseId
        Dim findRow As Integer = -1
        For Each r As DataGridViewRow In dgvCoursePart.Rows
            If r.Cells(cxCourseId).Value IsNot Nothing Then
                If CInt(r.Cells(cxCourseId).Value).Equals(findVal) Then
                    findRow = r.Index
                    Exit For
                End If
            End If
        Next
        If findRow <> -1 Then
            dgvCoursePart.Rows(findRow).Selected = True
            dgvCoursePart.Select()
            dgvCoursePart.FirstDisplayedScrollingRowIndex = dgvCoursePart.SelectedRows(0).Index
        End If
    End Sub

    ''' <summary>
    ''' ExecuteScalar gives 1 when any trial mark row belongs to a subject of the current
    ''' CoursePartId, and Nothing when there are none. Nothing compares as 0, so the result is False
    ''' then. The edit handlers use this to lock the fields.
    ''' </summary>
    Public Function isExistingUSATrialMarkEntry() As Boolean
        Dim cmd As New OleDb.OleDbCommand
        Dim SQLQuery As String
        Dim count As Object
        SQLQuery = "Select 1 FROM USATrialMarkEntry INNER JOIN USACourseSubject On USACourseSubject.CourseSubjectId=USATrialMarkEntry.CourseSubjectId WHERE USACourseSubject.CoursePartId=" & CoursePartId
        cmd = New OleDb.OleDbCommand(SQLQuery, conSchool)
        count = cmd.ExecuteScalar()
        If count = 1 Then
            isExistingUSATrialMarkEntry = True
        Else
            isExistingUSATrialMarkEntry = False
        End If


    End Function

    ''' <summary>
    ''' Looks up a link for the selected course and part, putting strWhereClause in front of the
    ''' condition, so the caller's prefix must end with "And ". On a match it also loads the grading
    ''' scale and the entry method ("M" gives mark, anything else gives grade) into the form before
    ''' returning True.
    ''' </summary>
    Public Function isExistsCourse(ByVal strTableName As String, Optional ByVal strWhereClause As String = "1=1") As Boolean
        Dim strSQL As String
        Dim strExistWhere As String
        Dim cmdExist As New OleDb.OleDbCommand
        Dim adpExist As OleDb.OleDbDataAdapter
        Dim dsExist As DataSet = New DataSet

        strExistWhere = "CourseId=" & CboCourse.SelectedValue & " And PartId =" & cboPart.SelectedValue
        strExistWhere = strWhereClause & strExistWhere

        strSQL = "Select CoursePartId, GradeTypeId, EntryMethod FROM " & strTableName & " Where " & strExistWhere
        cmdExist = New OleDbCommand(strSQL, conSchool)
        adpExist = New OleDbDataAdapter(cmdExist)
        adpExist.Fill(dsExist)

        If dsExist.Tables(0).Rows.Count > 0 Then
            cboGradingScale.SelectedValue = dsExist.Tables(0).Rows(0).Item("GradeTypeId")
            If dsExist.Tables(0).Rows(0).Item("EntryMethod") = "M" Then
                rbMark.Checked = True
                rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                isExistsCourse = True
            Else
                rbGradeEntry.Checked = True
                rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                isExistsCourse = True
            End If


        Else
            isExistsCourse = False
        End If
    End Function

    ''' <summary>
    ''' Joins the first index ids from the array with ", " and stores the result in CboCourse.Tag.
    ''' For example, index 3 with values 4, 9 and 12 gives "4, 9, 12", which save uses as an IN list
    ''' and listCheck splits back apart. The callers only invoke it when index is above 0.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        Dim strSelect As String
        dsCustom.AcceptChanges()


        For i = 0 To index - 1
            If i = 0 Then
                strSelect = value(i)
            Else
                strSelect &= ", " & value(i)
            End If
        Next
        CboCourse.Tag = strSelect
        Dim WherStr As String = Name & " In(" & strSelect & ") Then "
    End Sub

    ''' <summary>
    ''' Fills the shared frmSelect with the same joins and order as fillGrid, four visible columns
    ''' with captions and widths, and a position just below this form's top-left corner. It then
    ''' shows it modally; btnEdit_Click reads the chosen id from gSelectReturnId.
    ''' </summary>
    Private Sub SelectCoursePart()
   
        With frmSelect
            .LoadSelectDet("CoursePartId",
                                    "Courses.Description",
                                    "USAPartMaster.PartName+'  '+USAPartMaster.Description",
                                    "GradeTypeName",
                                    "Switch(EntryMethod ='M','Mark Entry',EntryMethod ='G','Grade Entry' )", "''", "''", "''", "''", "''", "''")
            .currTable = "USAPartMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USAGradeTypeMaster ON USACoursePart.GradeTypeId = USAGradeTypeMaster.GradeTypeId) ON USAPartMaster.PartId = USACoursePart.PartId"
            .currOrderBy = "Courses.CourseOrder, USAPartMaster.PartOrder"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 5
            .currTop = Me.Location.Y + 190
            .currConn = conSchool
            .currWhere = "1=1"
            .currFormHW(360, 530)
            .currCapName1 = "Course"
            .currCapName2 = "Part"
            .currCapName3 = "Grading Scale"
            .currCapName4 = "Entry Method"
            .currColWidth(2, 4, 3, 3, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Deletes the loaded link by CoursePartId, outside any transaction.
    ''' </summary>
    Private Sub delete()
        deleteRecords("USACoursePart", "CoursePartId=" & CoursePartId, Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' Deletion needs a loaded record, and ids of 100 or below are refused.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If editMode = False Then
            uMsgD("in 'New' Mode")
            isValidDelete = False
        ElseIf editMode = True Then
            If CoursePartId <= 100 Then
                uMsgE("Deletion is not possible for predefined Course Part")
                isValidDelete = False
            Else
                isValidDelete = True
            End If
        Else
            isValidDelete = True
        End If

    End Function

    ''' <summary>
    ''' Collects the ids of the checked list items into strarray and counts them in index. For
    ''' example, with five items where items 1 and 3 are checked, strarray(0) and strarray(1) get
    ''' their ids and index ends at 2. The ReDim drops old contents, which is harmless because the
    ''' array was just cleared.
    ''' </summary>
    Private Sub customOKk()

        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For count = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(count).Checked = True Then
                ' SubItems(1) is the zero-width Id column set up in listLoad. strarray is grown
                ' above so that every list item has a slot, and index counts the ids filled.
                strarray(index) = lstCustom.Items(count).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub

    Private Sub contentDelete(ByVal Name As String)
    End Sub

    ''' <summary>
    ''' Rebuilds the checklist from the combo's bound rows, starting at index 2, so combo entry i
    ''' becomes list row i - 2, with Item(0) as the id and Item(1) as the name. Ids already in
    ''' CboCourse.Tag are then checked again, so reopening the panel shows the earlier choice.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        For i = 2 To cbo.Items.Count - 1  'For fill Custom listview .. here 2 represents number of set items in the combo Ex: --SELECT-- ,--ALL--
            Dim item As New ListViewItem
            item.SubItems.Add(cbo.Items(i).Item(0))

            item.SubItems.Add(cbo.Items(i).Item(1))

            lstCustom.Items.Add(item)
        Next

        If Not IsNothing(CboCourse.Tag) Then
            Dim tagArray As String() = CboCourse.Tag.Split(","c)
            For i = 2 To cbo.Items.Count - 1  'For fill Custom listview .. here 2 represents number of set items in the combo Ex: --SELECT-- ,--ALL--
                For j = 0 To tagArray.Length - 1
                    If tagArray(j) = cbo.Items(i).Item(0) Then
                        lstCustom.Items(i - 2).Checked = True
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' The combo sits inside GroupBox1, so its coordinates are shifted by the group box offset to
    ''' place the panel just below it on the form. The other inputs are disabled while the panel is
    ''' open; CboCourse is not in that list.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom1.Visible = True
        uEnableControls(False, cboSection, cboPart, cboGradingScale, btnDelete, btnEdit, btnSave, rbGradeEntry, rbMark, dgvCoursePart)
        pnlCustom1.Location = New Point(cbo.Left + GroupBox1.Left, cbo.Top + cbo.Height + GroupBox1.Top)
        pnlCustom1.BringToFront()
    End Sub

    ''' <summary>
    ''' Permissions are applied again after init, although refreshForm already set them.
    ''' </summary>
    Private Sub frmCoursePart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        init()
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)

    End Sub

    ''' <summary>
    ''' Reacts only when the user is on the section combo, so programmatic changes (loadCoursePart,
    ''' initCombo) do not rebuild the course list. Nothing compares as 0, so a value of Nothing or 0
    ''' falls to the placeholder branch, just as -99999 does.
    ''' </summary>
    Private Sub cboSection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSection" Then
                    CboCourse.DataSource = Nothing
                    CboCourse.Items.Clear()
                    If cboSection.SelectedValue <> -99999 And cboSection.SelectedValue <> Nothing Then
                        ucboFillBySort("CourseID", "Description", "Courses where SectionID=" & cboSection.SelectedValue, CboCourse, conSchool, True, True, False, False, False, "2", "Asc", "CourseOrder", Nothing)
                    Else
                        CboCourse.Items.Add("--SELECT--")
                        CboCourse.SelectedItem = "--SELECT--"
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the custom panel. If at least one course is checked, the ids become the tag; if none
    ''' is checked, the combo goes back to -9999 with no tag, so save writes to every course. The
    ''' remaining lines re-enable the form and restore focus.
    ''' </summary>
    Private Sub btnCustomOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomOK.Click
        Try

            customOKk()
            If index > 0 Then
                If cmbString = customArray.Course Then
                    customAdd(customArray.Course, strarray)

                End If
            Else
                ctrl.SelectedValue = -9999
                CboCourse.Tag = Nothing

            End If
            ' The box is cleared while chkLod is 0, so its handler also unticks every list item.
            If chkCustomSelectAll.Checked = True Then
                chkCustomSelectAll.Checked = False
            End If
            pnlCustom1.Visible = False
            uEnableControls(True, cboSection, cboPart, cboGradingScale, btnDelete, btnEdit, btnSave, rbGradeEntry, rbMark, dgvCoursePart)
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            ctrl.Focus()

            ' uEnableControls re-enabled both radio buttons, so the gcnstPart1Id rule (mark entry
            ' only) has to be applied again.
            If cboPart.SelectedValue <> gcnstPart1Id Then
                rbGradeEntry.Enabled = True
            Else
                rbMark.Checked = True
                rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                rbGradeEntry.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the panel without applying it. When cmbString is not among dsCustom's names, the
    ''' combo is reset to -9999 and the tag cleared, so any choice made in the panel is discarded.
    ''' chkLod is raised around changes to the select-all box so those changes do not alter the list
    ''' items.
    ''' </summary>
    Private Sub btnCustomCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomCancel.Click

        Dim Count As Integer
        Dim Count1 As Integer
        Dim CountNo As Integer 'To check the countnumber of strings present in  cmbstring
        pnlCustom1.Visible = False
        uEnableControls(True, cboSection, cboPart, cboGradingScale, btnDelete, btnEdit, btnSave, rbGradeEntry, rbMark, dgvCoursePart)
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)

        For ctrCustom = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(ctrCustom).Item(0) = cmbString Then
                CountNo = 1

            End If
        Next

        If CountNo = 0 Then
            chkLod = 1
            flagload = 0
            chkCustomSelectAll.Checked = False
            ctrl.SelectedValue = -9999
            CboCourse.Tag = Nothing
            chkLod = 0
            flagload = 1
            'Check all Large Multi-select is unchecked and it will load the standard all

            For Count = 0 To lstCustom.Items.Count - 1
                If lstCustom.Items(Count).Checked = True Then
                    Exit For
                End If
                Count1 = Count
            Next

            If Count1 = lstCustom.Items.Count - 1 Then
                ctrl.SelectedValue = -9999

            End If

            ctrl.Focus()
        End If
        chkLod = 1
        chkCustomSelectAll.Checked = False
        chkLod = 0
        ctrl.Focus()
        If cboPart.SelectedValue <> gcnstPart1Id Then
            rbGradeEntry.Enabled = True
        Else
            rbMark.Checked = True
            rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
            rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
            rbGradeEntry.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the select-all box in step with the items. ItemCheck fires before the item changes, so
    ''' the changing item is judged by e.NewValue and the others by their current Checked state. If
    ''' any item ends up unchecked, the box is cleared under chkLod so the other items stay as they
    ''' are; if all are checked, the box is set.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try


            For count = 0 To lstCustom.Items.Count - 1
                If count = e.Index Then
                    ' CheckState.Unchecked is 0 and converts to False, while Checked and
                    ' Indeterminate convert to True.
                    If CBool(e.NewValue) = CBool(CheckState.Unchecked) Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = CBool(CheckState.Unchecked)
                        chkLod = 0
                        Exit Sub
                    End If
                ElseIf lstCustom.Items(count).Checked = False Then
                    chkLod = 1
                    chkCustomSelectAll.Checked = CBool(CheckState.Unchecked)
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
    ''' Acts only on user changes. The value -9998 opens the checklist panel for courses; any other
    ''' value drops a pending tag and closes the panel. A real course value also scrolls the grid to
    ''' that course's first row, and the gcnstPart1Id rule on entry method is applied again.
    ''' </summary>
    Private Sub CboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboCourse.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "CboCourse" Then
                    ctrl = CboCourse
                    If CboCourse.SelectedValue <> -9998 Then
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        CboCourse.Tag = Nothing
                        pnlCustom1.Visible = False
                        uEnableControls(True, cboSection, cboPart, cboGradingScale, btnDelete, btnEdit, btnSave, rbGradeEntry, rbMark, dgvCoursePart)
                        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    Else
                        listCheck(customArray.Course, CboCourse)
                        showSelectCustom(CboCourse)
                        lstCustom.Width = 199
                        pnlCustom1.Width = 201
                        pnlCustom1.Width = 198
                        cmbString = customArray.Course
                    End If

                    ' Moving the grid selection is skipped when the grading scale combo's value is
                    ' -9999.
                    If CboCourse.SelectedValue <> -9998 And cboGradingScale.SelectedValue <> -9999 Then
                        getFocusonCourse(CboCourse.SelectedValue)
                    End If
                    If cboPart.SelectedValue = gcnstPart1Id Then
                        rbMark.Checked = True
                        rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                        rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbGradeEntry.Enabled = False
                    Else
                        rbGradeEntry.Enabled = True
                    End If
                    CboCourse.Focus()
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' When chkLod is 0, ticking or unticking the box sets every list item to match. Code that only
    ''' needs to show the box state raises chkLod first.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try

            If chkLod = 0 Then                                  ' checking the flag for selectall
                If chkCustomSelectAll.Checked = True Then
                    For Count = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(Count).Checked = True
                    Next

                Else
                    For Count = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(Count).Checked = False
                    Next

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The transaction starts only after validation passes. isTranSet records whether a rollback is
    ''' still possible: it is cleared right after Commit, so an exception in refreshFormForSave does
    ''' not try to roll back a committed transaction.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim tranObj As OleDb.OleDbTransaction = Nothing
        Dim isTranSet As Boolean = False
        Try
            If isValidSave() Then
                Cursor = Cursors.WaitCursor
                tranObj = conSchool.BeginTransaction
                isTranSet = True

                save(tranObj)

                tranObj.Commit()
                isTranSet = False
                refreshFormForSave()
                Cursor = Cursors.Default

            End If
        Catch ex As Exception
            If isTranSet Then tranObj.Rollback()
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on clicks while this button has focus, making the checked option bold; the two
    ''' radio button handlers together keep the bold font on the checked one.
    ''' </summary>
    Private Sub rbGradeEntry_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGradeEntry.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "rbGradeEntry" Then
                    If rbGradeEntry.Checked = True Then
                        rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                        rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    Else
                        rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)

                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbMark_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMark.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "rbMark" Then
                    If rbMark.Checked = True Then
                        rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                        rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    Else
                        rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    End If
                End If


            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' An id of -1 from the dialog means nothing was chosen. After loading, the section is locked
    ''' in edit mode. When trial marks exist, every field of the link is locked; when only subjects
    ''' refer to the link, the section, course and part are locked but the grading scale and entry
    ''' method can still change.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Try

            SelectCoursePart()
            If gSelectReturnId <> -1 Then
                loadCoursePart(gSelectReturnId)


                CboCourse.Focus()
                cboSection.Enabled = True
                CboCourse.Enabled = True
                cboGradingScale.Enabled = True
                cboPart.Enabled = True
                rbMark.Enabled = True
                ' The section is disabled right after being enabled, so in edit mode it ends up
                ' locked in every case.
                cboSection.Enabled = False
                rbGradeEntry.Enabled = True
                If isExistingUSATrialMarkEntry() Then
                    cboSection.Enabled = False
                    CboCourse.Enabled = False
                    cboGradingScale.Enabled = False
                    cboPart.Enabled = False
                    rbGradeEntry.Enabled = False
                    rbMark.Enabled = False
                ElseIf isExistingRecord("USACourseSubject", "CoursePartId=" & CoursePartId, Nothing) Then
                    cboSection.Enabled = False
                    CboCourse.Enabled = False
                    cboPart.Enabled = False

                End If
                If cboPart.SelectedValue = gcnstPart1Id Then
                    rbMark.Checked = True
                    rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                    rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbGradeEntry.Enabled = False
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Merges equal Course values (column 5, the same as cxCourse) into one block. The background
    ''' is filled, and a bottom line is drawn only where the next row's course differs, the next row
    ''' is empty, or the row is the last one. Text is drawn only on the first row of each run. For
    ''' example, rows A, A, B: row 0 shows A with no bottom line, row 1 is blank with a line, and
    ''' row 2 shows B. Handled stops the default painting.
    ''' </summary>
    Private Sub dgvCoursePart_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvCoursePart.CellPainting
        If e.ColumnIndex = 5 AndAlso e.RowIndex <> -1 Then
            Using gridBrush As Brush = New SolidBrush(dgvCoursePart.GridColor), backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                Using gridLinePen As Pen = New Pen(gridBrush)

                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)
                    'Draw the bottom grid line for the cell
                    If e.RowIndex <> dgvCoursePart.Rows.Count - 1 Then
                        If dgvCoursePart.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                            If Not dgvCoursePart.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString = e.Value.ToString Then
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                            End If
                        Else
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If
                    Else
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                    End If

                    'Draw the right grid line for the cell
                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)
                    'Draw the cell content
                    If e.Value IsNot Nothing Then
                        If e.RowIndex > 0 Then
                            If Not dgvCoursePart.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString = e.Value.ToString Then
                                e.Graphics.DrawString(e.Value, e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                            End If
                        Else
                            e.Graphics.DrawString(e.Value, e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                        End If
                    End If
                    e.Handled = True
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Alternates white and light grey backgrounds by row parity (row 3 is grey), except in column
    ''' 5, whose back colour is read by the custom painting above.
    ''' </summary>
    Private Sub dgvCoursePart_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvCoursePart.CellFormatting
        If e.ColumnIndex <> 5 Then
            With dgvCoursePart

                If e.RowIndex Mod 2 = 0 Then
                    e.CellStyle.BackColor = Color.White
                Else
                    e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' The wait cursor is reset in both the normal and the error path.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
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
    ''' Permission and id checks come first, then user confirmation; the grid is reloaded afterwards
    ''' so the deleted link disappears.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try

            If isValidDelete() Then
                If uMsgBoxDelete(cnstFormCaption, cnstFormCaption) Then
                    Cursor = Cursors.WaitCursor
                    delete()
                    refreshForm()
                    cboSection.Focus()
                    Cursor = Cursors.Default


                End If

            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, cnstFormCaption)

        End Try
    End Sub

    ''' <summary>
    ''' Loads the clicked row and then applies the same locking rules as btnEdit_Click: section
    ''' locked, every field locked when trial marks exist, and section, course and part locked when
    ''' subjects refer to the link.
    ''' </summary>
    Private Sub dgvCoursePart_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCoursePart.CellDoubleClick
        Try

            loadCoursePartfromGrid()
            cboSection.Enabled = True
            CboCourse.Enabled = True
            cboGradingScale.Enabled = True
            cboPart.Enabled = True
            rbGradeEntry.Enabled = True
            rbMark.Enabled = True
            cboSection.Enabled = False
            If isExistingUSATrialMarkEntry() Then
                cboSection.Enabled = False
                CboCourse.Enabled = False
                cboGradingScale.Enabled = False
                cboPart.Enabled = False
                rbGradeEntry.Enabled = False
                rbMark.Enabled = False
            ElseIf isExistingRecord("USACourseSubject", "CoursePartId=" & CoursePartId, Nothing) Then
                cboSection.Enabled = False
                CboCourse.Enabled = False
                cboPart.Enabled = False

            End If
            If cboPart.SelectedValue = gcnstPart1Id Then
                rbMark.Checked = True
                rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                rbGradeEntry.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    Private Sub cboGradingScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGradingScale.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboGradingScale" Then
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on user changes: choosing gcnstPart1Id forces mark entry and disables grade entry,
    ''' and any other part re-enables it.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboPart" Then
                    If cboPart.SelectedValue <> gcnstPart1Id Then
                        rbGradeEntry.Enabled = True
                    Else
                        rbMark.Checked = True
                        rbMark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                        rbGradeEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbGradeEntry.Enabled = False

                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The Enter key handlers chain focus from section to course, part, grading scale, the mark
    ''' option and finally Save.
    ''' </summary>
    Private Sub cboSection_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSection.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboCourse.Focus()
        End If
    End Sub

    Private Sub CboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboPart.Focus()
        End If
    End Sub

    Private Sub cboPart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboGradingScale.Focus()
        End If
    End Sub

    Private Sub rbMark_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbMark.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnSave.Focus()
        End If
    End Sub

    Private Sub cboGradingScale_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboGradingScale.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbMark.Focus()

        End If
    End Sub

End Class
