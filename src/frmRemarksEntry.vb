' Records per-student remark lists for a chosen remarks category, course, division and, depending
' on the category, a term and an assessment or periodic assessment. Each list is stored as one
' header row in USATrialRemarksEntry, plus one USATrialRemarksEntryDet row per picked remark. The
' filter combos cascade: category decides which of cboTerm and cboTrial are enabled, and course
' refills divisions, terms and trials. Nearly every filter or student change calls initGrid, so
' grid rows never outlive the selection they were loaded for. The entry grid
' dgvCoursePeriodicAssessment is edited through the popup grid dgvRemarks, which is filtered by
' the text typed into a Remarks cell; a pick writes RemarksId and Remarks into the row remembered
' in remarkGridRowIndex, and addTxtRemark rebuilds txtRemarks from the grid. Save and delete each
' run inside one OleDb transaction on conSchool, keyed by strSelCont, RemarkEntryId and
' SelectOneStud, which View fills first.
Imports System.Math
Imports System.IO.Directory
Public Class frmRemarksEntry
    ''' <summary>
    ''' Back color for rows that cannot be edited yet. It starts as an empty Color and only becomes
    ''' light grey in initForm, so initForm must run before any grid painting.
    ''' </summary>
    Public gInactiveRowColor As Color = New Color
    Dim strStudentId As String
    ''' <summary>
    ''' Comma-separated admission numbers returned by the student selection panel, for example
    ''' "12,15". Empty means no student is chosen. It is concatenated straight into AdmissionNo
    ''' filters and IN lists, so it must hold only numbers separated by commas.
    ''' </summary>
    Dim strSelCont As String
    ''' <summary>
    ''' Shared query text for several methods; delete and getConfirmCourse declare their own local
    ''' strQry that hides this one.
    ''' </summary>
    Dim strQry As String
    ''' <summary>
    ''' Form-level table that filldgvRemarks and getRemarkEntryData each replace with a new result.
    ''' </summary>
    Dim dt As DataTable
    ''' <summary>
    ''' Rows of the stored entry for the current filters, read by fillGrid.
    ''' </summary>
    Dim dtRemarkEntry As DataTable
    ''' <summary>
    ''' Column indexes of the entry grid. They must match the header order passed to uDgdfillHeader
    ''' in initGrid: RemarksEntryDetId, RemarksEntryId, Sl.No., RemarksId, Remarks, IsExist.
    ''' </summary>
    Const cxRemarksEntryDetId As Byte = 0
    Const cxRemarksEntryId As Byte = 1
    Const cxSlNo As Byte = 2
    Const cxRemarksId As Byte = 3
    Const cxRemarks As Byte = 4
    ''' <summary>
    ''' Reset to False at the start of updateGridStatus. While it is False, updateGridStatus and
    ''' firstRowStyle keep row 0 white and its Remarks cell editable.
    ''' </summary>
    Dim existRemarks As Boolean = False
    Const cnstFirstRow As Byte = 0
    ''' <summary>
    ''' IsExist column. The CellEnter, RowLeave and RowEnter handlers compare it with the string
    ''' "True" to keep such a row grey and locked.
    ''' </summary>
    Const cxExists As Byte = 5
    ''' <summary>
    ''' Number of blank rows that initGrid and fillGrid add, so the grid shows empty slots even when
    ''' nothing is stored.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' Set by CellEndEdit and consumed once by SelectionChanged, which then reselects the current
    ''' cell.
    ''' </summary>
    Dim blnSelectionChange As Boolean
    ''' <summary>
    ''' Entry-grid cell remembered on CellLeave and CellEndEdit. Focus has already moved to the
    ''' popup by the time a remark is picked, so the pick is written into this row rather than the
    ''' grid's current row.
    ''' </summary>
    Dim remarkGridRowIndex As Integer
    Dim remarkGridColIndex As Integer
    ''' <summary>
    ''' Column indexes in the popup grid, matching the SELECT RemarksId,Remarks order: column 0
    ''' holds the id (hidden when shown) and column 1 the text.
    ''' </summary>
    Const cxPopToolId As Byte = 0
    Const cxPopTool As Byte = 1
    ''' <summary>
    ''' Passed to isActionAvailable to decide whether Save and Delete are enabled, and to
    ''' uMsgBoxDelete as the caption of the delete prompt.
    ''' </summary>
    Dim cnstFormCaption As String = "Remarks Entry"
    ''' <summary>
    ''' True only after the Delete key is pressed in the entry grid; almost every other key or popup
    ''' action sets it back to False, and RowEnter copies it into isPressDelete.
    ''' </summary>
    Dim IsDeleteKey As Boolean
    ''' <summary>
    ''' Zero means no stored entry is loaded, so save inserts new headers. fillGrid sets it to the
    ''' header id of the single student's stored entry, and save then rewrites that header.
    ''' </summary>
    Dim RemarkEntryId As Integer = 0
    ''' <summary>
    ''' Set by getRemarkEntryData: True when strSelCont holds no comma. Save's rewrite path and the
    ''' marks link both need it True.
    ''' </summary>
    Dim SelectOneStud As Boolean
    Dim isPressDelete As Boolean
    Dim blView As Boolean
    ''' <summary>
    ''' Public so other code can read the current selection. btnView_Click_1 fills most of these
    ''' when it shows the marks link; Catagory is set when the category changes.
    ''' </summary>
    Public Catagory As String = ""
    Public StudName As String = ""
    Public Division As String = ""
    Public AssPer As String = ""
    Public Term As String = ""
    Public CourseId As Integer = 0
    Public DivisionId As Integer = 0
    Public TermId As Integer = 0
    Public AdmnNo As Integer = 0
    Public Ass_PeriodicID As Integer = 0
    ''' <summary>
    ''' Set by getConfirmCourse: True only when the selected course's ConfirmCourse equals
    ''' gcnstCourseNine or gcnstCourseTen.
    ''' </summary>
    Public confirmCourse9Or10 As Boolean = False
    ''' <summary>
    ''' Entry point called from the Load handler.
    ''' </summary>
    Private Sub init()
        initForm()
    End Sub
    ''' <summary>
    ''' Sets the inactive color before refreshForm, because refreshForm calls initGrid, which paints
    ''' every row with gInactiveRowColor.
    ''' </summary>
    Private Sub initForm()
        gInactiveRowColor = Color.FromArgb(235, 235, 235)
        showTitleIcon(Me)
        refreshForm()
    End Sub
    ''' <summary>
    ''' Clearing strSelCont as well as the text means save has no students to write and isValidView
    ''' asks for a student again.
    ''' </summary>
    Private Sub clearStdents()
        txtStudent.Text = ""
        strSelCont = ""
    End Sub
    ''' <summary>
    ''' Rebuilds txtRemarks from the grid by joining every non-empty Remarks cell with commas and
    ''' ending with a period. For example, rows "Good" and "Neat" give "Good,Neat."; a grid with no
    ''' remarks clears the box. It runs after popup picks, typing and row deletion, so the box
    ''' follows the grid.
    ''' </summary>
    Private Sub addTxtRemark()
        Dim remarkStr As String = ""
        For i As Integer = 0 To dgvCoursePeriodicAssessment.Rows.Count - 1
            ' A VB comparison of an Object with Nothing treats an empty string as Nothing, so
            ' blank cells as well as null cells are skipped.
            If dgvCoursePeriodicAssessment.Rows(i).Cells(cxRemarks).Value <> Nothing Then
                remarkStr = remarkStr & dgvCoursePeriodicAssessment.Rows(i).Cells(cxRemarks).Value & ","
            End If
        Next
        If remarkStr <> "" Then
            ' TrimEnd drops the comma left after the last remark before the closing period is
            ' added.
            txtRemarks.Text = remarkStr.TrimEnd(",") & "."
        Else : txtRemarks.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the entry grid from nothing: columns, 25 grey rows, and a disabled grid that only
    ''' fillGrid enables again, so the user has to press View before editing. It also resets
    ''' RemarkEntryId to 0, so a save after any filter change inserts instead of rewriting a header
    ''' loaded under other filters.
    ''' </summary>
    Private Sub initGrid()
        RemarkEntryId = 0
        With dgvCoursePeriodicAssessment
            .Enabled = False
            .Rows.Clear()
            .Columns.Clear()
            uDgdfillHeader(dgvCoursePeriodicAssessment, New String() _
                           {"RemarksEntryDetId", "RemarksEntryId", "Sl.No.", "RemarksId", "Remarks", "IsExist"})
            ' Width weights in column order; only Sl.No. (0.5) and Remarks (4) get a nonzero
            ' weight, leaving the id and IsExist columns without width.
            uDgdSetColumnWidthAuto(dgvCoursePeriodicAssessment, New Double() {0, 0, 0.5, 0, 4, 0})
            ' Align the content of cells in column two to the middle.
            uDgdColumnAlign(dgvCoursePeriodicAssessment, DataGridViewContentAlignment.MiddleLeft, New Integer() {cxSlNo, cxRemarks})
            ' Runs after the MiddleLeft call, so Sl.No. ends up centred while Remarks stays
            ' left-aligned.
            uDgdColumnAlign(dgvCoursePeriodicAssessment, DataGridViewContentAlignment.MiddleCenter, New Integer() {cxSlNo})

            uDgdColumnNotSortable(dgvCoursePeriodicAssessment, New Integer() {cxRemarksEntryDetId, cxRemarksEntryId, cxSlNo, cxRemarksEntryId, cxRemarks, cxExists})
            .Rows.Add(cnstGridMinRows)
            .GridColor = Color.Gray
            .RowHeadersVisible = False
            ' Every row starts grey; updateGridStatus, fillGrid and the row handlers whiten the
            ' rows that become usable.
            For Each row As DataGridViewRow In dgvCoursePeriodicAssessment.Rows
                row.DefaultCellStyle.BackColor = gInactiveRowColor
            Next
            .ClearSelection()
        End With
    End Sub
    ''' <summary>
    ''' Courses and categories are loaded in full. Division, trial and term are bound to queries
    ''' ending in 1=2, so they start empty until a course or category choice refills them. Each
    ''' DataSource is cleared before rebinding.
    ''' </summary>
    Private Sub fillCombo()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
        cboDivision.DataSource = Nothing
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        cboCategory.DataSource = Nothing
        ucboFillBySort("CategoryId", "CategoryName", "USARemarksCategory ", cboCategory, conSchool, False, False, True, False, False, "1", "Asc", "")
        cboTrial.DataSource = Nothing
        ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        cboTerm.DataSource = Nothing
        ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
    End Sub
    ''' <summary>
    ''' Loads every remark of the selected category into the popup grid. The TextChanged handler of
    ''' the editing box later replaces this with a prefix-filtered list.
    ''' </summary>
    Private Sub filldgvRemarks()
        dt = New DataTable
        strQry = "SELECT RemarksId,Remarks FROM USARemarks where CategoryId=" & cboCategory.SelectedValue
        dt = getDataTable(strQry, conSchool)
        dgvRemarks.DataSource = dt
    End Sub
    ''' <summary>
    ''' Full reset used on load, Refresh and after a delete. It closes the marks form, rebinds all
    ''' combos, disables term and trial, clears student, text and grid, and re-reads the save and
    ''' delete permissions.
    ''' </summary>
    Private Sub refreshForm()
        linklblShowMarks.Visible = False
        frmRemarksEntryMarkDetails.Close()
        fillCombo()
        cboTerm.Enabled = False
        cboTrial.Enabled = False
        IsDeleteKey = False
        clearStdents()
        txtRemarks.Clear()
        RemarkEntryId = 0
        filldgvRemarks()
        dgvRemarks.Visible = False
        LaPeriodical.Text = ""
        LaStarTerm.Visible = False
        LaStrar.Visible = False
        initGrid()
        cboCategory.Select()
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub
    ''' <summary>
    ''' Lighter reset that keeps the combo choices and returns focus to the student button.
    ''' </summary>
    Private Sub saveRefresh()
        clearStdents()
        txtRemarks.Clear()
        RemarkEntryId = 0
        filldgvRemarks()
        dgvRemarks.Visible = False
        initGrid()
        btnSelStudents.Focus()
    End Sub
   
    ''' <summary>
    ''' Puts periodic assessment groups into cboTrial, which doubles as the periodic-assessment
    ''' combo. DataSource is set to Nothing before Items.Clear because a bound ComboBox does not
    ''' allow its Items to be changed.
    ''' </summary>
    Private Sub fillPeriodicalAssessment()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' The value -99999 is what isValidView treats as "nothing selected". Without both a course
        ' and a term the combo is bound to an empty 1=2 query instead.
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USAPeriodicAssessment.PeriodicAssessmentId", "PeriodicAssessment", "USAPeriodicAssessment INNER JOIN USACoursePeriodicAssessment ON USAPeriodicAssessment.PeriodicAssessmentId = USACoursePeriodicAssessment.PeriodicAssessmentId WHERE USACoursePeriodicAssessment.CourseId=" & cboCourse.SelectedValue & " And USACoursePeriodicAssessment.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ucboFillBySort("PeriodicAssessmentId", "PeriodicAssessment", "USAPeriodicAssessment where 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
    End Sub
    ''' <summary>
    ''' Lists only the divisions of the selected course, or binds an empty list when no course is
    ''' chosen.
    ''' </summary>
    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        End If
    End Sub
    ''' <summary>
    ''' Keeps a spare blank row below the current one, so a pick on the last row can move the cursor
    ''' down.
    ''' </summary>
    Private Sub addLastRow()
        If dgvCoursePeriodicAssessment.CurrentRow.Index = dgvCoursePeriodicAssessment.Rows.Count - 1 Then
            dgvCoursePeriodicAssessment.Rows.Add()
        End If
    End Sub
    ''' <summary>
    ''' Terms offered are those having at least one trial for any subject of the course's parts,
    ''' made distinct and sorted by TermOrder.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
        End If
    End Sub
    ''' <summary>
    ''' Trials offered are those defined for the selected course and term; otherwise the combo is
    ''' bound empty.
    ''' </summary>
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 Then

            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
    End Sub
    ''' <summary>
    ''' Configures the shared selection panel and shows it modally; btnSelStudents_Click then reads
    ''' the chosen admission numbers from gSelectStringId.
    ''' </summary>
    Private Sub showStudents()
        With frmSelectPanel1
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Students"
            .currOrderBy = "ClassNo,Name"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 125
            .currTop = Me.Location.Y + 140
            .currConn = conSchool
            ' Students are filtered by division only when a course and a division are chosen;
            ' otherwise 1=2 gives an empty list.
            If cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue <> -99999 Then
                .currWhere = "Students.DivisionID=" & cboDivision.SelectedValue
            Else
                .currWhere = "1=2"
            End If
            .currFormHW(275, 600)
            .currCapName1 = CStr("Name")
            .currCapName2 = CStr("Admission No.")
            .currCapName3 = CStr("Class No.")
            .currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            ' Passes the current selection to the panel as currCheck.
            .currCheck = strSelCont
            .currColNeeded = .currCapName3
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' Writes one detail row per grid row that holds a picked RemarksId, with SlOrder taken from
    ''' the Sl.No. cell. getNewId is called once, and later ids are counted up locally inside the
    ''' same transaction: with a next id of 40 and three picked rows, the rows get 40, 41 and 42.
    ''' Rows with typed text but no RemarksId are not stored.
    ''' </summary>
    Private Sub saveRemarkDet(ByVal tranObj As OleDb.OleDbTransaction, ByVal RemarkEntryId As Integer)
        Dim RemarkEntryDetId As Long = getNewId("RemarksEntryDetId", "USATrialRemarksEntryDet", conSchool, tranObj)
        For i As Integer = 0 To dgvCoursePeriodicAssessment.RowCount - 1
            If dgvCoursePeriodicAssessment.Rows(i).Cells(cxRemarksId).Value <> Nothing Then
                Dim htData As New Hashtable
                htData.Add("RemarksEntryId", RemarkEntryId)
                htData.Add("RemarksEntryDetId", RemarkEntryDetId)
                htData.Add("RemarksId", dgvCoursePeriodicAssessment.Rows(i).Cells(cxRemarksId).Value)
                htData.Add("SlOrder", dgvCoursePeriodicAssessment.Rows(i).Cells(cxSlNo).Value)
                saveRecords("USATrialRemarksEntryDet", htData, "", conSchool, tranObj)
                RemarkEntryDetId += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the RemarksEntryId of the first header matching the where clause, or 0, running on
    ''' conSchool within the caller's transaction when one is given.
    ''' </summary>
    Public Function isExistingRemarkEntry(ByVal strTableName As String, _
                                        Optional ByVal strWhereClause As String = "1=1", _
                                        Optional ByVal sqlTran As OleDb.OleDbTransaction = Nothing) As Integer
        Dim strCriteria As String = ("SELECT RemarksEntryId FROM " & strTableName & " Where " & strWhereClause)
        Dim cmd As New OleDb.OleDbCommand(strCriteria, conSchool)
        If Not IsNothing(sqlTran) Then
            cmd.Transaction = sqlTran
        End If
        ' vbEmpty is 0, and a query with no rows returns Nothing, which compares equal to 0. So
        ' with no match the function returns 0.
        If cmd.ExecuteScalar() <> vbEmpty Then
            Return CInt(cmd.ExecuteScalar())
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Two paths. With RemarkEntryId 0, each selected student gets a new header plus detail rows,
    ''' after any existing header for the same category, term and trial or periodic assessment is
    ''' deleted. With a loaded entry and a single student, that student's header is rewritten and
    ''' its detail rows are replaced. It must run inside the caller's transaction so a failure rolls
    ''' back every student.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDb.OleDbTransaction)
        Dim cmd As New OleDb.OleDbCommand
        Dim whereClause As String = String.Empty
        If RemarkEntryId = 0 Then
            Dim arrSelCont As String() = strSelCont.Split(",")
            If strSelCont <> String.Empty Then
                ' This local hides the form field. Ids are fetched once and counted up per
                ' student: with a next id of 100 and students "5,9", student 5 gets header 100 and
                ' student 9 gets 101.
                Dim RemarkEntryId As Long = getNewId("RemarksEntryId", "USATrialRemarksEntry", conSchool, tranObj)
                Dim RemarkEntryDetId As Long = getNewId("RemarksEntryDetId", "USATrialRemarksEntryDet", conSchool, tranObj)
                For i As Integer = 0 To arrSelCont.Length - 1
                    Dim htData As New Hashtable

                    ' The filter is rebuilt for each student from which combos are enabled. For a
                    ' Term category with term 3 it reads " AND TermId=3 AND CategoryId=<category>
                    ' AND PeriodicAssessmentId IS NULL AND TrialId IS NULL", because cboTrial is
                    ' disabled for that category.
                    whereClause = ""
                    If cboTerm.Enabled = True Then
                        whereClause = whereClause & " AND TermId=" & cboTerm.SelectedValue
                    Else
                        whereClause = whereClause & " AND TermId IS NULL"
                    End If
                    whereClause = whereClause & " AND CategoryId=" & cboCategory.SelectedValue

                    If Me.cboTrial.Enabled = True Then
                        If cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                            whereClause = whereClause & " AND PeriodicAssessmentId=" & cboTrial.SelectedValue
                        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
                            whereClause = whereClause & " AND TrialId=" & cboTrial.SelectedValue
                        End If
                    Else
                        whereClause = whereClause & " AND PeriodicAssessmentId IS NULL AND TrialId IS NULL"
                    End If
                    ' Detail rows go before their header, and the header goes before the new
                    ' insert, so each student keeps at most one entry per category, term and
                    ' assessment.
                    Dim RemarkEntryIdCurr As Integer = isExistingRemarkEntry("USATrialRemarksEntry", "AdmissionNo=" & arrSelCont(i) & whereClause, tranObj)
                    If RemarkEntryIdCurr <> 0 Then
                        deleteRecords("USATrialRemarksEntryDet", "RemarksEntryId=" & RemarkEntryIdCurr, conSchool, tranObj)
                        deleteRecords("USATrialRemarksEntry", "RemarksEntryId=" & RemarkEntryIdCurr, conSchool, tranObj)
                    End If
                    htData.Add("RemarksEntryId", RemarkEntryId)
                    htData.Add("AdmissionNo", arrSelCont(i))
                    htData.Add("CategoryId", cboCategory.SelectedValue)
                    htData.Add("TrialRemarks", strSQL(txtRemarks.Text))
                    ' Which optional columns are written depends on the category; the Final
                    ' category sets none of TermId, TrialId or PeriodicAssessmentId.
                    If cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
                        htData.Add("TermId", cboTerm.SelectedValue)
                        htData.Add("TrialId", cboTrial.SelectedValue)
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
                        htData.Add("TermId", cboTerm.SelectedValue)

                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                        htData.Add("TermId", cboTerm.SelectedValue)
                        htData.Add("PeriodicAssessmentId", cboTrial.SelectedValue)
                    End If
                    saveRecords("USATrialRemarksEntry", htData, "", conSchool, tranObj)
                    ' Every selected student gets the same remark list from the grid under their
                    ' own header id.
                    saveRemarkDet(tranObj, RemarkEntryId)
                    RemarkEntryId += 1
                Next
            End If
        Else
            ' The rewrite path needs SelectOneStud, which only View sets, so a loaded entry can
            ' only be rewritten for one student.
            If SelectOneStud = True Then
                Dim arrSelCont As String() = strSelCont.Split(",")
                If strSelCont <> String.Empty Then
                    Dim htData As New Hashtable
                    htData.Add("AdmissionNo", strSelCont)
                    htData.Add("CategoryId", cboCategory.SelectedValue)
                    htData.Add("TrialRemarks", strSQL(txtRemarks.Text))
                    If cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
                        htData.Add("TermId", cboTerm.SelectedValue)
                        htData.Add("TrialId", cboTrial.SelectedValue)
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
                        htData.Add("TermId", cboTerm.SelectedValue)
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                        htData.Add("TermId", cboTerm.SelectedValue)
                        htData.Add("PeriodicAssessmentId", cboTrial.SelectedValue)
                    End If
                    ' Targets the loaded header through the RemarksEntryId filter. The detail rows
                    ' are then deleted and rewritten, so the stored list follows the grid's
                    ' current order and content.
                    saveRecords("USATrialRemarksEntry", htData, "RemarksEntryId =" & RemarkEntryId, conSchool, tranObj)
                    deleteRecords("USATrialRemarksEntryDet", "RemarksEntryId=" & RemarkEntryId, conSchool, tranObj)
                    saveRemarkDet(tranObj, RemarkEntryId)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' One admission number shows that student's name; several show a count, for example "12,15,20"
    ''' gives "3 Students Selected". Splitting an empty string still yields one element, hence the
    ''' extra empty check.
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)
        Dim cmd As New OleDb.OleDbCommand
        Dim myArray As Array
        myArray = Split(studId, ",")
        If myArray.Length = 1 Then
            If strSelCont <> String.Empty Then
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= " & studId
                cmd = New OleDb.OleDbCommand(strQry, conSchool)
                txtStudent.Text = cmd.ExecuteScalar
            Else
                txtStudent.Text = ""
            End If
        Else : txtStudent.Text = myArray.Length & " Students Selected"
        End If
    End Sub
    ''' <summary>
    ''' Treats RemarkEntryId 0 as nothing loaded to delete.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If RemarkEntryId = 0 Then
            uMsgE("No data to delete")
            Return False
        Else : Return True
        End If
    End Function
    ''' <summary>
    ''' Finds every header of the selected students for the current category, narrowed by the trial
    ''' id, the term id or the periodic assessment id depending on the category (Final matches on
    ''' category alone), then removes each header's detail rows before the header itself. If no
    ''' category branch matches, strQry stays unassigned.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDb.OleDbTransaction)
        Dim strQry As String
        If cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
            strQry = "select RemarksEntryId from USATrialRemarksEntry where AdmissionNo in(" & strSelCont & ") and CategoryId=" & cboCategory.SelectedValue & " and TrialId=" & cboTrial.SelectedValue
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
            strQry = "select RemarksEntryId from USATrialRemarksEntry where AdmissionNo in(" & strSelCont & ") and CategoryId=" & cboCategory.SelectedValue & " and TermId=" & cboTerm.SelectedValue
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
            strQry = "select RemarksEntryId from USATrialRemarksEntry where AdmissionNo in(" & strSelCont & ") and CategoryId=" & cboCategory.SelectedValue & " and PeriodicAssessmentId=" & cboTrial.SelectedValue
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatFinal Then
            strQry = "select RemarksEntryId from USATrialRemarksEntry where AdmissionNo in(" & strSelCont & ") and CategoryId=" & cboCategory.SelectedValue
        End If
        Dim dt As DataTable = getDataTable(strQry, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                deleteRecords("USATrialRemarksEntryDet", "RemarksEntryId=" & dt.Rows(i).Item("RemarksEntryId"), conSchool, tranObj)
                deleteRecords("USATrialRemarksEntry", "RemarksEntryId=" & dt.Rows(i).Item("RemarksEntryId"), conSchool, tranObj)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Grows the popup to fit its rows but stops once the running total passes the given grid's
    ''' height. With 22-pixel rows and a 300-pixel grid, the loop exits when the total reaches 308,
    ''' after 14 rows; three rows give 66. The check runs before each row is added, so the result
    ''' can exceed the limit by one row.
    ''' </summary>
    Private Sub dgvListAutoHeight(ByVal grid As DataGridView)
        Dim totHeight As Long = 0
        Dim row As DataGridViewRow
        For Each row In dgvRemarks.Rows
            If totHeight > grid.Height Then
                Exit For
            End If
            totHeight = totHeight + row.Height
        Next
        'set the height of the grid
        dgvRemarks.Height = totHeight
    End Sub
    ''' <summary>
    ''' Shared by View, Save and Delete. It checks category, course, division, then term and trial
    ''' only when those combos are enabled, and finally the student box, focusing the first missing
    ''' one. The trial message names a periodical assessment group when that category is chosen.
    ''' </summary>
    Private Function isValidView()
        If cboCategory.SelectedValue = -99999 Then
            uMsgE("Select Category")
            cboCategory.Focus()
            Return False
        End If
        If cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        End If

        If cboDivision.SelectedValue = -99999 Then
            uMsgE("Select Division")
            cboDivision.Focus()
            Return False
        End If
        If cboTerm.SelectedValue = -99999 And cboTerm.Enabled = True Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        End If
        If cboTrial.SelectedValue = -99999 And cboTrial.Enabled = True Then
            If cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                uMsgE("Select Periodical Assessment Group")
            Else
                uMsgE("Select Assessment")
            End If
            cboTrial.Focus()
            Return False
        End If
        If String.IsNullOrWhiteSpace(txtStudent.Text) Then
            uMsgE("Select Student")
            btnSelStudents.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Sl.No. marks an active row. Active rows turn white, get an editable Remarks cell and are
    ''' renumbered; every other row is emptied, greyed and made read-only. The counter grows for
    ''' every row, so a row's number equals its index plus one. For example, if rows 0 and 1 hold
    ''' numbers and row 2 does not, they become 1 and 2 and row 2 is cleared.
    ''' </summary>
    Private Sub updateGridStatus(ByVal grid As DataGridView)
        existRemarks = False
        Dim slNo As Long = 1
        dgvCoursePeriodicAssessment.GridColor = Color.Gray
        For Each row As DataGridViewRow In grid.Rows
            If row.Cells(cxSlNo).Value IsNot Nothing Then
                row.DefaultCellStyle.BackColor = Color.White
                row.Cells(cxRemarks).ReadOnly = False
                row.Cells(cxSlNo).Value = slNo
            Else
                row.Cells(cxRemarks).Value = Nothing
                row.Cells(cxSlNo).Value = Nothing
                row.Cells(cxRemarksEntryDetId).Value = Nothing
                row.Cells(cxRemarksEntryId).Value = Nothing
                row.Cells(cxRemarksId).Value = Nothing
                row.DefaultCellStyle.BackColor = gInactiveRowColor
                row.ReadOnly = True
            End If
            slNo = slNo + 1
        Next
        ' Row 0 is kept editable, so an emptied grid still has a place to start typing.
        If existRemarks = False Then
            dgvCoursePeriodicAssessment.Rows(cnstFirstRow).Cells(cxRemarks).ReadOnly = False
        End If
        firstRowStyle()
    End Sub
    ''' <summary>
    ''' Styles row 0 as active with Sl.No. 1 while existRemarks is False.
    ''' </summary>
    Private Sub firstRowStyle()
        If existRemarks = False Then
            dgvCoursePeriodicAssessment.Rows(cnstFirstRow).DefaultCellStyle.BackColor = Color.White
            dgvCoursePeriodicAssessment.Rows(cnstFirstRow).Cells(cxRemarks).ReadOnly = False
            dgvCoursePeriodicAssessment.Rows(cnstFirstRow).Cells(cxSlNo).Value = 1
        End If
    End Sub
    ''' <summary>
    ''' Builds the query for the stored entry under the current filters. The detail table is LEFT
    ''' JOINed, so a header without details still returns one row with null detail columns;
    ''' USARemarks is LEFT JOINed to supply the text. Each branch fixes which of TermId, TrialId and
    ''' PeriodicAssessmentId must match or be null, mirroring what save writes for that category.
    ''' </summary>
    Private Function getRemarkEntryData() As DataTable
        Dim addStud As String = ""
        ' With no comma, the query is narrowed to that one student and AdmnNo is set. CInt needs
        ' strSelCont to be a single number here.
        If strSelCont.Split(",").Length = 1 Then
            addStud = " And USATrialRemarksEntry.AdmissionNo = " & strSelCont
            SelectOneStud = True
            AdmnNo = CInt(strSelCont)
        Else
            SelectOneStud = False
        End If

        ' Final entries have no term, trial or periodic assessment; Term entries match the term;
        ' Periodic entries match term and group; any other category matches term and trial.
        If cboCategory.SelectedValue = genumRemarksCategory.RmCatFinal Then
            strQry = "SELECT Q1.RemarksEntryId, Q1.RemarksEntryDetId, Q1.RemarksId, Q2.Remarks, Q1.TrialRemarks, Q1.AdmissionNo FROM(SELECT USATrialRemarksEntry.RemarksEntryId, USATrialRemarksEntryDet.RemarksEntryDetId, USATrialRemarksEntryDet.RemarksId, USATrialRemarksEntry.TrialRemarks, USATrialRemarksEntry.AdmissionNo FROM(USATrialRemarksEntry LEFT JOIN USATrialRemarksEntryDet On USATrialRemarksEntry.RemarksEntryId = USATrialRemarksEntryDet.RemarksEntryId) INNER JOIN Students On USATrialRemarksEntry.AdmissionNo = Students.AdmissionNo WHERE Students.CourseID =" & cboCourse.SelectedValue & " And TermId IS NULL " & " And TrialId IS NULL " & " And USATrialRemarksEntry.CategoryId =" & cboCategory.SelectedValue & addStud & " And PeriodicAssessmentId IS NULL " & ")  AS Q1 LEFT JOIN (SELECT USARemarks.RemarksId, USARemarks.Remarks From USARemarks)  AS Q2 ON Q1.RemarksId = Q2.RemarksId "
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
            strQry = "SELECT Q1.RemarksEntryId, Q1.RemarksEntryDetId, Q1.RemarksId, Q2.Remarks, Q1.TrialRemarks, Q1.AdmissionNo FROM(SELECT USATrialRemarksEntry.RemarksEntryId, USATrialRemarksEntryDet.RemarksEntryDetId, USATrialRemarksEntryDet.RemarksId, USATrialRemarksEntry.TrialRemarks, USATrialRemarksEntry.AdmissionNo FROM(USATrialRemarksEntry LEFT JOIN USATrialRemarksEntryDet On USATrialRemarksEntry.RemarksEntryId = USATrialRemarksEntryDet.RemarksEntryId) INNER JOIN Students On USATrialRemarksEntry.AdmissionNo = Students.AdmissionNo WHERE Students.CourseID =" & cboCourse.SelectedValue & " And TermId =" & cboTerm.SelectedValue & " And TrialId IS NULL " & " And USATrialRemarksEntry.CategoryId =" & cboCategory.SelectedValue & addStud & " And PeriodicAssessmentId IS NULL " & ")  AS Q1 LEFT JOIN (SELECT USARemarks.RemarksId, USARemarks.Remarks From USARemarks)  AS Q2 ON Q1.RemarksId = Q2.RemarksId "
        ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
            strQry = "SELECT Q1.RemarksEntryId, Q1.RemarksEntryDetId, Q1.RemarksId, Q2.Remarks, Q1.TrialRemarks, Q1.AdmissionNo FROM(SELECT USATrialRemarksEntry.RemarksEntryId, USATrialRemarksEntryDet.RemarksEntryDetId, USATrialRemarksEntryDet.RemarksId, USATrialRemarksEntry.TrialRemarks, USATrialRemarksEntry.AdmissionNo FROM(USATrialRemarksEntry LEFT JOIN USATrialRemarksEntryDet On USATrialRemarksEntry.RemarksEntryId = USATrialRemarksEntryDet.RemarksEntryId) INNER JOIN Students On USATrialRemarksEntry.AdmissionNo = Students.AdmissionNo WHERE Students.CourseID =" & cboCourse.SelectedValue & " And TermId =" & cboTerm.SelectedValue & " And TrialId IS NULL " & " And USATrialRemarksEntry.CategoryId =" & cboCategory.SelectedValue & addStud & " And PeriodicAssessmentId=" & cboTrial.SelectedValue & ")  AS Q1 LEFT JOIN (SELECT USARemarks.RemarksId, USARemarks.Remarks From USARemarks)  AS Q2 ON Q1.RemarksId = Q2.RemarksId "
        Else
            strQry = "SELECT Q1.RemarksEntryId, Q1.RemarksEntryDetId, Q1.RemarksId, Q2.Remarks, Q1.TrialRemarks, Q1.AdmissionNo FROM(SELECT USATrialRemarksEntry.RemarksEntryId, USATrialRemarksEntryDet.RemarksEntryDetId, USATrialRemarksEntryDet.RemarksId, USATrialRemarksEntry.TrialRemarks, USATrialRemarksEntry.AdmissionNo FROM(USATrialRemarksEntry LEFT JOIN USATrialRemarksEntryDet On USATrialRemarksEntry.RemarksEntryId = USATrialRemarksEntryDet.RemarksEntryId) INNER JOIN Students On USATrialRemarksEntry.AdmissionNo = Students.AdmissionNo WHERE Students.CourseID =" & cboCourse.SelectedValue & " And TermId =" & cboTerm.SelectedValue & " And TrialId =" & cboTrial.SelectedValue & " And USATrialRemarksEntry.CategoryId =" & cboCategory.SelectedValue & addStud & " And PeriodicAssessmentId IS NULL)  AS Q1 LEFT JOIN (SELECT USARemarks.RemarksId, USARemarks.Remarks From USARemarks)  AS Q2 ON Q1.RemarksId = Q2.RemarksId "
        End If
        dt = New DataTable
        dt = getDataTable(strQry, conSchool)
        Return dt
    End Function
    ''' <summary>
    ''' Only the remarks text is required. Because addTxtRemark fills it from picked rows, one
    ''' picked remark is enough, but typed text alone also passes.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If String.IsNullOrWhiteSpace(txtRemarks.Text) Then
            uMsgE("Enter Remarks")
            txtRemarks.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads the selected course's ConfirmCourse; a course without a row counts as neither nine nor
    ''' ten.
    ''' </summary>
    Private Sub getConfirmCourse()
        Dim dt As New DataTable
        Dim dt1 As New DataTable
        Dim strQry As String = "SELECT ConfirmCourse FROM  Courses WHERE CourseID=" & cboCourse.SelectedValue
        Dim cnn As OleDb.OleDbConnection = Nothing
        dt = getDataTable(strQry, cnn)
        If dt.Rows.Count > 0 Then
            If dt.Rows(0).Item("ConfirmCourse") = gcnstCourseNine Or dt.Rows(0).Item("ConfirmCourse") = gcnstCourseTen Then
                confirmCourse9Or10 = True
            Else
                confirmCourse9Or10 = False
            End If
        Else
            confirmCourse9Or10 = False
        End If
    End Sub
    ''' <summary>
    ''' Returns True and shows "Select Remarks" when a row has a stored detail id or a RemarksId but
    ''' no RemarksId, meaning the row was never given a picked remark.
    ''' </summary>
    Private Function isGridEmpty() As Boolean
        For Each row As DataGridViewRow In dgvCoursePeriodicAssessment.Rows
            If row.Cells(cxRemarksId).Value <> Nothing Or row.Cells(cxRemarksEntryDetId).Value <> Nothing Then
                If row.Cells(cxRemarksId).Value Is Nothing Then
                    uMsgE("Select Remarks")
                    row.Cells(cxRemarks).Selected = True
                    dgvCoursePeriodicAssessment.Focus()
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Reset after a successful save. It keeps the combo filters, so the next student can be
    ''' entered under the same category and term.
    ''' </summary>
    Private Sub refreshForSave()
        IsDeleteKey = False
        clearStdents()
        txtRemarks.Clear()
        RemarkEntryId = 0
        filldgvRemarks()
        dgvRemarks.Visible = False
        initGrid()
        txtRemarks.Clear()
    End Sub
    ''' <summary>
    ''' Loads the stored entry and shows it only for a single student; a multi-student selection
    ''' starts from a blank grid with row 0 active. Every loaded row sets RemarkEntryId to the same
    ''' header id, so a later save rewrites that header. For example, three stored remarks fill rows
    ''' 0 to 2 with Sl.No. 1 to 3 and leave the cursor on row 2.
    ''' </summary>
    Private Sub fillGrid()
        dtRemarkEntry = getRemarkEntryData()
        RemarkEntryId = 0
        With dgvCoursePeriodicAssessment
            .Enabled = True
            .Rows.Clear()
            .Rows.Add(cnstGridMinRows)
            ' A header without details still yields one row, so RemarkEntryId is set and row 0
            ' gets Sl.No. 1 with empty remark cells.
            If dtRemarkEntry.Rows.Count > 0 And SelectOneStud = True Then
                For i As Integer = 0 To dtRemarkEntry.Rows.Count - 1
                    ' Adds rows when a student has more remarks than the 25 blank rows.
                    If i >= .Rows.Count Then
                        .Rows.Add()
                    End If
                    getRemarkEntryData()
                    RemarkEntryId = CInt(dtRemarkEntry.Rows(i).Item("RemarksEntryId"))
                    .Rows(i).Cells(cxRemarksEntryId).Value = dtRemarkEntry.Rows(i).Item("RemarksEntryId")
                    .Rows(i).Cells(cxSlNo).Value = i + 1
                    If Not IsDBNull(dtRemarkEntry.Rows(i).Item("RemarksEntryDetId")) Then
                        .Rows(i).Cells(cxRemarksEntryDetId).Value = dtRemarkEntry.Rows(i).Item("RemarksEntryDetId")
                    Else : .Rows(i).Cells(cxRemarksEntryDetId).Value = Nothing
                    End If
                    If Not IsDBNull(dtRemarkEntry.Rows(i).Item("Remarks")) Then
                        .Rows(i).Cells(cxRemarks).Value = dtRemarkEntry.Rows(i).Item("Remarks")
                    Else : .Rows(i).Cells(cxRemarks).Value = Nothing
                    End If
                    If Not IsDBNull(dtRemarkEntry.Rows(i).Item("RemarksId")) Then
                        .Rows(i).Cells(cxRemarksId).Value = dtRemarkEntry.Rows(i).Item("RemarksId")
                    Else : .Rows(i).Cells(cxRemarksId).Value = Nothing
                    End If
                    ' All rows of one header carry the same TrialRemarks, so the box ends up with
                    ' the header's stored text.
                    txtRemarks.Text = dtRemarkEntry.Rows(i).Item("TrialRemarks")
                Next
                blView = True
                ' Puts the cursor on the last loaded row and makes its Remarks cell editable.
                dgvCoursePeriodicAssessment.CurrentCell = dgvCoursePeriodicAssessment.Rows(dtRemarkEntry.Rows.Count - 1).Cells(cxRemarks)
                If dgvCoursePeriodicAssessment.CurrentRow.Index = 0 Then
                    dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value = 1
                Else
                    dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value = Val(dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxSlNo).Value) + 1
                End If
                dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarks).ReadOnly = False
                dgvCoursePeriodicAssessment.Rows(dtRemarkEntry.Rows.Count - 1).Cells(cxRemarks).Selected = True
                dgvCoursePeriodicAssessment.Focus()
            Else
                dgvCoursePeriodicAssessment.Rows(cnstFirstRow).DefaultCellStyle.BackColor = Color.White
                dgvCoursePeriodicAssessment.Rows(cnstFirstRow).Cells(cxSlNo).Value = 1
                dgvCoursePeriodicAssessment.ClearSelection()
                dgvCoursePeriodicAssessment.CurrentCell = dgvCoursePeriodicAssessment.Rows(cnstFirstRow).Cells(cxRemarks)
                dgvCoursePeriodicAssessment.Rows(cnstFirstRow).Cells(cxRemarks).Selected = True
                dgvCoursePeriodicAssessment.Focus()
            End If
            dt.Dispose()
            ' Runs last so colors, read-only state and numbering match the filled rows.
            updateGridStatus(dgvCoursePeriodicAssessment)
        End With
    End Sub
    Private Sub frmRemarksEntry_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            init()
            ' Permissions are set here and again inside refreshForm, which init reaches through
            ' initForm.
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The cascade runs only when cboCategory is the active control. Rebinding the combo in
    ''' fillCombo also raises this event, and without the guard it would reset the form. The
    ''' category decides which of term and trial are enabled, the asterisk labels and the Catagory
    ''' value; divisions, terms and trials are then refilled and the grid and text are reset.
    ''' </summary>
    Private Sub cboCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCategory.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCategory" Then
                    ' A Term category needs a term but no trial.
                    If cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
                        LaStrar.Visible = False
                        cboTerm.Enabled = True
                        cboTrial.Enabled = False
                        LaStarTerm.Visible = True
                        fillTerm()
                        LaPeriodical.Text = ""
                        Catagory = "Term"
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
                        cboTerm.Enabled = True
                        LaStrar.Visible = True
                        fillTerm()
                        cboTrial.Enabled = True
                        LaStarTerm.Visible = True
                        fillTrial()
                        LaPeriodical.Text = cboCategory.Text
                        Catagory = "Assessment"
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                        LaStarTerm.Visible = True
                        LaStrar.Visible = True
                        cboTerm.Enabled = True
                        fillTerm()
                        cboTrial.Enabled = True
                        fillPeriodicalAssessment()
                        LaPeriodical.Text = cboCategory.Text
                        Catagory = "Periodic"
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatFinal Then
                        cboTerm.Enabled = False
                        cboTrial.Enabled = False
                        LaStarTerm.Visible = False
                        LaStrar.Visible = False
                        LaPeriodical.Text = ""
                        Catagory = "Final"
                    End If
                    fillDivision()
                    fillTerm()
                    fillTrial()
                    initGrid()
                    txtRemarks.Clear()
                End If
            End If
            ' Runs on every change, user-made or not, so the marks link never stays tied to an
            ' older selection.
            linklblShowMarks.Visible = False
            frmRemarksEntryMarkDetails.Close()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' When the user changes the course, divisions and terms are refilled, cboTrial gets the list
    ''' for the current category, confirmCourse9Or10 is recomputed, and grid, student and text are
    ''' reset.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboCourse") And (cboCourse.SelectedValue <> Nothing) Then
                    fillDivision()
                    fillTerm()
                    If cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
                        fillTrial()
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                        fillPeriodicalAssessment()
                    End If
                    getConfirmCourse()

                    initGrid()
                    clearStdents()
                    txtRemarks.Clear()
                End If
            End If
            linklblShowMarks.Visible = False
            frmRemarksEntryMarkDetails.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' No ActiveControl guard here, so rebinding the division list also resets the grid and the
    ''' student choice; students belong to a division, so the old selection no longer applies.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        initGrid()
        clearStdents()
        txtRemarks.Clear()
        linklblShowMarks.Visible = False
        frmRemarksEntryMarkDetails.Close()
    End Sub
    ''' <summary>
    ''' Delete in the student box clears the selection instead of editing its display text.
    ''' </summary>
    Private Sub txtStudent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStudent.KeyDown
        If e.KeyValue = Keys.Delete Then
            clearStdents()
        End If
    End Sub
    ''' <summary>
    ''' Validates, reloads the grid and popup list, then decides whether to show the marks link. The
    ''' link needs one student. For category value 1 the trial's course part must also equal
    ''' gcnstPart1Id; for other categories dtPart stays empty and one student is enough. When shown,
    ''' the current ids and texts are copied into the public fields.
    ''' </summary>
    Private Sub btnView_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            Dim dtPart As New DataTable
            If isValidView() = True Then
                txtRemarks.Clear()
                initGrid()
                fillGrid()
                dgvCoursePeriodicAssessment.Focus()
                filldgvRemarks()

                If cboCategory.SelectedValue = 1 Then
                    dtPart = getDataTable("SELECT DISTINCT USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACoursePart.PartId" & vbCrLf & _
                "                    FROM USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf & _
                "                    WHERE (((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "));", conSchool)
                End If
                If dtPart.Rows.Count > 0 Then
                    If SelectOneStud And dtPart.Rows(0).Item("PartId") = gcnstPart1Id Then
                        linklblShowMarks.Visible = True
                        CourseId = cboCourse.SelectedValue
                        DivisionId = cboDivision.SelectedValue
                        TermId = cboTerm.SelectedValue
                        Ass_PeriodicID = cboTrial.SelectedValue
                        StudName = txtStudent.Text
                        Division = cboDivision.Text
                        AssPer = cboTrial.Text
                        Term = cboTerm.Text
                    Else
                        linklblShowMarks.Visible = False
                    End If
                Else
                    If SelectOneStud Then
                        linklblShowMarks.Visible = True
                        CourseId = cboCourse.SelectedValue
                        DivisionId = cboDivision.SelectedValue
                        TermId = cboTerm.SelectedValue
                        Ass_PeriodicID = cboTrial.SelectedValue
                        StudName = txtStudent.Text
                        Division = cboDivision.Text
                        AssPer = cboTrial.Text
                        Term = cboTerm.Text
                    Else
                        linklblShowMarks.Visible = False
                    End If

                End If
            End If
            ' The marks form is closed even when validation fails.
            frmRemarksEntryMarkDetails.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    ''' <summary>
    ''' A new trial or periodic group invalidates the loaded rows.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        initGrid()
        txtRemarks.Clear()
        linklblShowMarks.Visible = False
        frmRemarksEntryMarkDetails.Close()
    End Sub
    ''' <summary>
    ''' Remembers the edited cell and, when the popup is open, moves focus into it so the user can
    ''' pick from the filtered list.
    ''' </summary>
    Private Sub dgvCoursePeriodicAssessment_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCoursePeriodicAssessment.CellEndEdit
        Try
            blnSelectionChange = True
            remarkGridColIndex = dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex
            remarkGridRowIndex = dgvCoursePeriodicAssessment.CurrentRow.Index
            If (dgvRemarks.Visible) Then
                dgvRemarks.Focus()
            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try

    End Sub
    Private Sub dgvCoursePeriodicAssessment_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgvCoursePeriodicAssessment.SelectionChanged
        Try
            ' Consumes the flag from CellEndEdit once, and only while the popup is hidden.
            If (blnSelectionChange And dgvRemarks.Visible = False) Then
                blnSelectionChange = False
                dgvCoursePeriodicAssessment.CurrentCell.Selected = True
            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Unlocks the current row when the row above holds a picked remark and numbers it one more
    ''' than that row; rows whose IsExist is "True" stay grey and read-only. The next row is locked
    ''' and greyed while it has no RemarksId, unless it is the grid's last row. Moving up, or to a
    ''' different column than the remembered one, hides the popup.
    ''' </summary>
    Private Sub dgvCoursePeriodicAssessment_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCoursePeriodicAssessment.CellEnter
        Try
            If dgvCoursePeriodicAssessment.CurrentRow.Index <> 0 Then
                If dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxRemarksId).Value <> Nothing Then
                    If dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index).Cells(cxExists).Value <> "True" Then
                        dgvCoursePeriodicAssessment.CurrentRow.DefaultCellStyle.BackColor = Color.White
                        dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value = Val(dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxSlNo).Value) + 1
                        dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarks).ReadOnly = False
                    Else
                        dgvCoursePeriodicAssessment.CurrentRow.DefaultCellStyle.BackColor = gInactiveRowColor
                        dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarks).ReadOnly = True
                        dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value = Val(dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxSlNo).Value) + 1
                    End If
                End If
            End If
            ' The check is skipped when the next row is the last one.
            If (dgvCoursePeriodicAssessment.CurrentRow.Index + 1) <> (dgvCoursePeriodicAssessment.RowCount - 1) Then
                If dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index + 1).Cells(cxRemarksId).Value = Nothing Then
                    dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index + 1).ReadOnly = True
                    dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index + 1).DefaultCellStyle.BackColor = gInactiveRowColor
                End If
            End If

            If dgvCoursePeriodicAssessment.CurrentRow.Cells(cxExists).Value = "True" Then
                dgvCoursePeriodicAssessment.CurrentRow.ReadOnly = True
                dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).ReadOnly = False
            End If
            If dgvCoursePeriodicAssessment.CurrentRow.Index < remarkGridRowIndex Then
                dgvRemarks.Visible = False
                dgvCoursePeriodicAssessment.Focus()
            Else
                If Not dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = remarkGridColIndex Then
                    dgvRemarks.Visible = False
                    dgvCoursePeriodicAssessment.Focus()
                End If
            End If
            If dgvRemarks.Visible = False Then
                dgvCoursePeriodicAssessment.Focus()
            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Typed text in a Remarks cell is only a popup filter. If the cell is left without a picked
    ''' RemarksId, the text is cleared, so only picked remarks reach the grid and the database.
    ''' </summary>
    Private Sub dgvCoursePeriodicAssessment_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCoursePeriodicAssessment.CellLeave
        Try
            Dim cmd As New OleDb.OleDbCommand
            remarkGridRowIndex = dgvCoursePeriodicAssessment.CurrentRow.Index

            remarkGridColIndex = dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex
            IsDeleteKey = False
            If dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                If dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarksId).Value Is Nothing Or dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarksId).Value Is System.DBNull.Value Then
                    dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarks).Value = Nothing
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Writes the picked id and text into the remembered row, adds a spare row at the end if
    ''' needed, hides the popup, and starts editing the next row's Remarks cell.
    ''' </summary>
    Private Sub dgvRemarks_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRemarks.CellDoubleClick
        Try
            If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                IsDeleteKey = False
                dgvCoursePeriodicAssessment.Rows(remarkGridRowIndex).Cells(cxRemarksId).Value = dgvRemarks.CurrentRow.Cells(cxPopToolId).Value
                dgvCoursePeriodicAssessment.Rows(remarkGridRowIndex).Cells(cxRemarks).Value = dgvRemarks.CurrentRow.Cells(cxPopTool).Value
                If dgvCoursePeriodicAssessment.CurrentRow.Index = dgvCoursePeriodicAssessment.Rows.Count - 1 Then
                    dgvCoursePeriodicAssessment.Rows.Add()
                End If
                dgvRemarks.Visible = False
                dgvCoursePeriodicAssessment.ClearSelection()
                dgvCoursePeriodicAssessment.CurrentCell.Selected = False
                dgvCoursePeriodicAssessment.CurrentCell = dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index + 1).Cells(cxRemarks)
                dgvCoursePeriodicAssessment.BeginEdit(False)
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Leaving the popup hides it and rebuilds the remarks text from the grid.
    ''' </summary>
    Private Sub dgvRemarks_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvRemarks.Leave
        Try
            dgvRemarks.Visible = False
            IsDeleteKey = False
            addTxtRemark()
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    Private Sub dgvRemarks_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvRemarks.Enter
        Try
            ' Comparing an Integer with Nothing compares with 0, so an empty popup hands focus
            ' straight back to the entry grid.
            If dgvRemarks.Rows.Count = Nothing Then
                dgvRemarks.Visible = False
                dgvCoursePeriodicAssessment.Focus()
            Else
                For Each cell As DataGridViewCell In dgvCoursePeriodicAssessment.Rows(remarkGridRowIndex).Cells
                    cell.Style.BackColor = Color.White
                Next
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Enter picks the highlighted remark into the remembered row, adds a spare row if needed, and
    ''' appends the remark of the row above the current row to txtRemarks. For example, "Good." plus
    ''' "Neat" becomes "Good,Neat.". Escape returns to the remembered cell; Up on the popup's first
    ''' row returns to editing that cell.
    ''' </summary>
    Private Sub dgvRemarks_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvRemarks.KeyDown
        Try
            IsDeleteKey = False
            If (e.KeyValue = Keys.Enter) Then
                If (Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks) Then
                    dgvCoursePeriodicAssessment.Rows(remarkGridRowIndex).Cells(cxRemarksId).Value = dgvRemarks.CurrentRow.Cells(cxPopToolId).Value
                    dgvCoursePeriodicAssessment.Rows(remarkGridRowIndex).Cells(cxRemarks).Value = dgvRemarks.CurrentRow.Cells(cxPopTool).Value
                    If dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                        If dgvCoursePeriodicAssessment.CurrentRow.Index = (dgvCoursePeriodicAssessment.Rows.Count - 1) Then
                            dgvCoursePeriodicAssessment.Rows.Add()
                        End If
                        dgvCoursePeriodicAssessment.CurrentRow.DefaultCellStyle.BackColor = Color.White
                        If dgvCoursePeriodicAssessment.CurrentRow.Index - 1 <> -1 Then
                            dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value = Val(dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxSlNo).Value) + 1
                            If Not String.IsNullOrWhiteSpace(txtRemarks.Text) Then
                                ' Replace removes every period in the text, not only the closing
                                ' one, before the next remark and a new period are added.
                                If txtRemarks.Text.Contains(".") Then
                                    txtRemarks.Text = txtRemarks.Text.Replace(".", "")
                                End If
                                txtRemarks.AppendText("," & dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxRemarks).Value & ".")
                            Else
                                txtRemarks.AppendText(dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxRemarks).Value & ".")
                            End If
                            ' Splitting on line feeds with RemoveEmptyEntries drops blank lines
                            ' from the box.
                            txtRemarks.Lines = (txtRemarks.Text.Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
                        End If
                        dgvCoursePeriodicAssessment.CurrentCell = dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index).Cells(cxRemarks)
                        dgvCoursePeriodicAssessment.BeginEdit(False)
                    End If
                    dgvRemarks.Visible = False
                    dgvCoursePeriodicAssessment.Focus()
                End If
            ElseIf (e.KeyValue = Keys.Escape) Then
                If (Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks) Then
                    dgvRemarks.Visible = False
                    dgvCoursePeriodicAssessment.CurrentCell = dgvCoursePeriodicAssessment.Rows(remarkGridRowIndex).Cells(cxRemarks)
                    dgvCoursePeriodicAssessment.CurrentCell.Selected = True
                    dgvCoursePeriodicAssessment.Focus()
                End If
            ElseIf e.KeyValue = Keys.Up Then
                If dgvRemarks.CurrentCell.RowIndex = 0 Then
                    dgvCoursePeriodicAssessment.CurrentCell = dgvCoursePeriodicAssessment.Rows(remarkGridRowIndex).Cells(remarkGridColIndex)
                    dgvRemarks.CurrentCell.Selected = False
                    dgvCoursePeriodicAssessment.CurrentCell.Selected = True
                    dgvCoursePeriodicAssessment.Focus()
                    dgvCoursePeriodicAssessment.BeginEdit(False)
                    dgvCoursePeriodicAssessment.CurrentCell.Selected = True
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    Private Sub dgvRemarks_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgvRemarks.KeyPress
        Try
            ' Codes 48 to 122 run from '0' to 'z', so letters and digits typed while the popup has
            ' focus are added to the remembered entry cell and editing resumes there. A space (32)
            ' is ignored.
            If Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 122 Then
                dgvCoursePeriodicAssessment.CurrentCell = dgvCoursePeriodicAssessment.Rows(remarkGridRowIndex).Cells(remarkGridColIndex)
                dgvCoursePeriodicAssessment.CurrentCell.Selected = True
                dgvCoursePeriodicAssessment.CurrentCell.Value += e.KeyChar
                dgvCoursePeriodicAssessment.BeginEdit(False)
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Central key handling for the entry grid. Down or Enter with the popup open moves into its
    ''' first row. Enter otherwise moves the selection itself and suppresses the default move.
    ''' Delete removes a Remarks row and appends a blank one, so the row count stays the same. F12
    ''' opens frmRemarks and F11 shows the popup under the current cell.
    ''' </summary>
    Private Sub dgvCoursePeriodicAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvCoursePeriodicAssessment.KeyDown
        Try
            IsDeleteKey = False
            If e.KeyCode = Keys.Down Then
                If dgvRemarks.Visible Then
                    dgvRemarks.Focus()
                    dgvRemarks.Rows(cnstFirstRow).Selected = True
                End If
            ElseIf e.KeyCode = Keys.Enter Then

                If dgvRemarks.Visible Then
                    dgvRemarks.Focus()
                    dgvRemarks.Rows(cnstFirstRow).Selected = True
                ElseIf Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                    ' On the last row Enter adds a row; otherwise it selects the next row's
                    ' Remarks cell.
                    If dgvCoursePeriodicAssessment.CurrentRow.Index = (dgvCoursePeriodicAssessment.Rows.Count - 1) Then
                        dgvCoursePeriodicAssessment.Rows.Add()
                    Else : dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index + 1).Cells(cxRemarks).Selected = True
                    End If
                ElseIf dgvCoursePeriodicAssessment.Columns(dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex + 1).Visible = True Then
                    dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index).Cells(dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex + 1).Selected = True
                Else : dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index).Cells(dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex + 2).Selected = True
                End If
                e.SuppressKeyPress = True
                e.Handled = True
                MyBase.OnKeyDown(e)
            ElseIf e.KeyCode = Keys.Delete Then
                IsDeleteKey = True
                If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                    ' A row without a stored detail id is always replaced by a blank row at the
                    ' bottom. A row with a detail id is replaced only when it held text. In both
                    ' cases the grid is renumbered through updateGridStatus and txtRemarks is
                    ' rebuilt when a remark was removed.
                    If IsDBNull(dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarksEntryDetId).Value) OrElse dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarksEntryDetId).Value = Nothing Then
                        Dim strSelText As Object = dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarks).Value
                        dgvCoursePeriodicAssessment.Rows.Remove(dgvCoursePeriodicAssessment.CurrentRow)
                        If strSelText <> Nothing Then
                            addTxtRemark()
                            IsDeleteKey = True
                        Else : IsDeleteKey = True
                        End If
                        dgvCoursePeriodicAssessment.Rows.Add()
                        updateGridStatus(dgvCoursePeriodicAssessment)
                        If dgvCoursePeriodicAssessment.CurrentRow.Index <> 0 Then
                            If dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxRemarksId).Value <> Nothing And dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxRemarks).Value <> Nothing Then
                                For Each cell As DataGridViewCell In dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index).Cells
                                    cell.Style.BackColor = Color.White
                                Next
                            End If
                        End If
                    Else
                        Dim strSelText As Object = dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarks).Value
                        dgvCoursePeriodicAssessment.Rows.Remove(dgvCoursePeriodicAssessment.CurrentRow)
                        If strSelText <> Nothing Then
                            addTxtRemark()
                            dgvCoursePeriodicAssessment.Rows.Add()


                            updateGridStatus(dgvCoursePeriodicAssessment)
                            If dgvCoursePeriodicAssessment.CurrentRow.Index <> 0 Then
                                If dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxRemarksId).Value <> Nothing And dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index - 1).Cells(cxRemarks).Value <> Nothing Then
                                    For Each cell As DataGridViewCell In dgvCoursePeriodicAssessment.Rows(dgvCoursePeriodicAssessment.CurrentRow.Index).Cells
                                        cell.Style.BackColor = Color.White
                                    Next
                                End If
                            End If
                        End If
                    End If
                ElseIf Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                    dgvCoursePeriodicAssessment.CurrentCell.Value = Nothing
                End If
            ElseIf e.KeyCode = Keys.F12 Then
                If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                    ' F12 works only on active rows, those with a Sl.No.
                    If dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                        frmRemarks.MdiParent = MainMenu
                        frmRemarks.Show()
                        frmRemarks.BringToFront()
                    End If
                End If
                IsDeleteKey = False
            ElseIf e.KeyCode = Keys.F11 Then
                If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                    ' F11 reopens the popup with its current list, placed under the cell and sized
                    ' by dgvListAutoHeight; it stays hidden when the list is empty.
                    If dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                        Dim Rect As System.Drawing.Rectangle
                        With dgvCoursePeriodicAssessment
                            Rect = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                            dgvRemarks.Left = (Rect.Left + .Left)
                            dgvRemarks.Top = (Rect.Top + Rect.Height + .Top)
                        End With
                        dgvRemarks.Columns(cxPopToolId).Visible = False
                        If dgvRemarks.Rows.Count = 0 Then
                            dgvRemarks.Visible = False
                        Else : dgvRemarks.Visible = True
                        End If
                        dgvListAutoHeight(dgvCoursePeriodicAssessment)
                        addLastRow()
                    End If
                End If
                IsDeleteKey = False
            ElseIf e.KeyCode = Keys.Escape Then
                If dgvRemarks.Visible Then
                    dgvRemarks.Visible = False
                End If
                IsDeleteKey = False
            Else
                IsDeleteKey = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Remark Entry")
        End Try
    End Sub
    ''' <summary>
    ''' The grid reuses one editing TextBox for every cell. Handlers are removed before being added
    ''' again, so each keystroke triggers them once, and they are attached only while a Remarks cell
    ''' is edited. CType throws if the editor is not a TextBox; the Catch reports it.
    ''' </summary>
    Private Sub dgvCoursePeriodicAssessment_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgvCoursePeriodicAssessment.EditingControlShowing
        Try
            dgvRemarks.Visible = False

            Dim editingTextBox As TextBox = CType(e.Control, TextBox)
            RemoveHandler editingTextBox.TextChanged, AddressOf txtBoxRemark_TextChanged
            RemoveHandler editingTextBox.KeyDown, AddressOf txtBoxRemark_KeyDown
            RemoveHandler editingTextBox.Leave, AddressOf txtBoxRemark_Leave
            If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                AddHandler editingTextBox.TextChanged, AddressOf txtBoxRemark_TextChanged
                AddHandler editingTextBox.KeyDown, AddressOf txtBoxRemark_KeyDown
                AddHandler editingTextBox.Leave, AddressOf txtBoxRemark_Leave
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Clears both the text and RemarksId of a Remarks cell whose editor is left blank.
    ''' </summary>
    Private Sub txtBoxTool_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If String.IsNullOrWhiteSpace(sender.text) Then
                If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                    dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarks).Value = Nothing
                    dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarksId).Value = Nothing
                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Down selects the popup's first remark, F12 opens frmRemarks for an active row, and F11 shows
    ''' the popup under the cell.
    ''' </summary>
    Private Sub txtBoxTool_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Down Then
            If Me.dgvRemarks.Visible = True Then
                Me.dgvRemarks.Rows(cnstFirstRow).Cells(cxPopTool).Selected = True
            End If
        ElseIf e.KeyValue = Keys.F12 Then
            If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                If dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                    frmRemarks.MdiParent = MainMenu
                    frmRemarks.Show()
                    frmRemarks.BringToFront()
                End If
            End If

        ElseIf e.KeyCode = Keys.F11 Then
            If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                If dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                    Dim Rect As System.Drawing.Rectangle
                    With dgvCoursePeriodicAssessment
                        Rect = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                        dgvRemarks.Left = (Rect.Left + .Left)
                        dgvRemarks.Top = (Rect.Top + Rect.Height + .Top)
                    End With
                    dgvRemarks.Columns(cxPopToolId).Visible = False
                    If dgvRemarks.Rows.Count = 0 Then
                        dgvRemarks.Visible = False
                    Else : dgvRemarks.Visible = True
                    End If
                    dgvListAutoHeight(dgvCoursePeriodicAssessment)
                    addLastRow()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on each keystroke in a Remarks editor. It lists the category's remarks whose text
    ''' starts with the typed text, ordered by text, and excludes the RemarksIds already picked in
    ''' other rows, so one remark cannot appear twice. For example, with ids 4 and 7 picked
    ''' elsewhere and "Go" typed, the query adds "RemarksId not in (4,7)" and matches the pattern
    ''' "Go%".
    ''' </summary>
    Private Sub txtBoxRemark_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim Rect As System.Drawing.Rectangle
            Dim dtRemarks As New DataTable
            Dim strWhereCont As String = ""
            Dim currRowIndex As Integer = dgvCoursePeriodicAssessment.CurrentRow.Index
            For i As Integer = 0 To dgvCoursePeriodicAssessment.Rows.Count - 1
                ' The current row is left out, so its own remark can still be picked again.
                If i <> currRowIndex Then
                    If dgvCoursePeriodicAssessment.Rows(i).Cells(cxRemarksId).Value <> Nothing Then
                        If strWhereCont = "" Then
                            strWhereCont = strWhereCont & dgvCoursePeriodicAssessment.Rows(i).Cells(cxRemarksId).Value.ToString
                        Else
                            strWhereCont = strWhereCont & "," & dgvCoursePeriodicAssessment.Rows(i).Cells(cxRemarksId).Value.ToString
                        End If
                    End If
                End If
            Next
            If strWhereCont = "" Then
                strQry = "SELECT RemarksId,Remarks FROM USARemarks where CategoryId=" & cboCategory.SelectedValue & " And Remarks  like " & strSQL(sender.Text & "%") & " order by Remarks"
            Else
                strQry = "SELECT RemarksId, Remarks FROM USARemarks Where RemarksId not in (" & strWhereCont & ") and Remarks like " & strSQL(sender.Text & "%") & " And CategoryId=" & cboCategory.SelectedValue & " order by Remarks"
            End If
            dtRemarks = getDataTable(strQry, conSchool)
            dgvRemarks.DataSource = dtRemarks
            With dgvCoursePeriodicAssessment
                ' GetCellDisplayRectangle is relative to the grid, so adding the grid's Left and
                ' Top places the popup just under the cell in the grid's parent coordinates.
                Rect = .GetCellDisplayRectangle(Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex, dgvCoursePeriodicAssessment.CurrentRow.Index, True)
                dgvRemarks.Left = (Rect.Left + .Left)
                dgvRemarks.Top = (Rect.Top + Rect.Height + .Top)
            End With
            dgvRemarks.Columns(cxPopToolId).Visible = False
            If dgvRemarks.Rows.Count = 0 Then
                dgvRemarks.Visible = False
            Else : dgvRemarks.Visible = True
            End If
            dgvListAutoHeight(dgvCoursePeriodicAssessment)
            addLastRow()
            addTxtRemark()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' A Remarks editor left blank clears the RemarksId too, so that row no longer produces a
    ''' detail row on save.
    ''' </summary>
    Private Sub txtBoxRemark_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If String.IsNullOrWhiteSpace(sender.text) Then
                If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                    dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarks).Value = Nothing
                    dgvCoursePeriodicAssessment.CurrentRow.Cells(cxRemarksId).Value = Nothing

                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same key handling as the grid's KeyDown, but raised inside the editing box, where the grid
    ''' itself does not see these keys.
    ''' </summary>
    Private Sub txtBoxRemark_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyValue = Keys.Down Then
            IsDeleteKey = False
            If Me.dgvRemarks.Visible = True Then
                Me.dgvRemarks.Rows(cnstFirstRow).Cells(cxPopTool).Selected = True
            End If
        ElseIf e.KeyValue = Keys.F12 Then
            If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                If dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                    frmRemarks.MdiParent = MainMenu
                    frmRemarks.Show()
                    frmRemarks.BringToFront()
                End If
            End If

        ElseIf e.KeyCode = Keys.F11 Then
            If Me.dgvCoursePeriodicAssessment.CurrentCell.ColumnIndex = cxRemarks Then
                If dgvCoursePeriodicAssessment.CurrentRow.Cells(cxSlNo).Value <> Nothing Then
                    Dim Rect As System.Drawing.Rectangle
                    With dgvCoursePeriodicAssessment
                        Rect = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                        dgvRemarks.Left = (Rect.Left + .Left)
                        dgvRemarks.Top = (Rect.Top + Rect.Height + .Top)
                    End With
                    dgvRemarks.Columns(cxPopToolId).Visible = False
                    If dgvRemarks.Rows.Count = 0 Then
                        dgvRemarks.Visible = False
                    Else : dgvRemarks.Visible = True
                    End If
                    dgvListAutoHeight(dgvCoursePeriodicAssessment)
                    addLastRow()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaving a row that holds a picked remark unlocks and whitens the next row unless it is
    ''' marked IsExist, then the whole grid is renumbered.
    ''' </summary>
    Private Sub dgvCoursePeriodicAssessment_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCoursePeriodicAssessment.RowLeave
        Try
            If dgvCoursePeriodicAssessment.Enabled = True Then
                ' Read late-bound from sender during RowLeave, before the grid moves its current
                ' row.
                Dim row As DataGridViewRow = sender.CurrentRow
                Dim index As Integer = dgvCoursePeriodicAssessment.Rows.IndexOf(row)
                If index <> dgvCoursePeriodicAssessment.Rows.Count - 1 Then
                    If dgvCoursePeriodicAssessment.Rows(index).Cells(cxRemarksId).Value <> Nothing And Not dgvCoursePeriodicAssessment.Rows(index + 1).Cells(cxExists).Value = "True" Then
                        dgvCoursePeriodicAssessment.Rows(index + 1).ReadOnly = False
                        dgvCoursePeriodicAssessment.Rows(index + 1).DefaultCellStyle.BackColor = Color.White

                    ElseIf dgvCoursePeriodicAssessment.Visible = False Then
                        dgvCoursePeriodicAssessment.Rows(index + 1).ReadOnly = True
                        dgvCoursePeriodicAssessment.Rows(index + 1).DefaultCellStyle.BackColor = gInactiveRowColor
                    End If
                End If

                updateGridStatus(dgvCoursePeriodicAssessment)
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the state of the row below the grid's current row at event time. The row is unlocked
    ''' when the row above it has a picked remark and it is not IsExist, or when it already holds
    ''' text; otherwise it is greyed and locked. The guard skips index 0 and an index one past the
    ''' last row.
    ''' </summary>
    Private Sub dgvCoursePeriodicAssessment_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCoursePeriodicAssessment.RowEnter
        Try
            '#####---- For pressing del key at cell crashing ----###########
            isPressDelete = False
            If dgvCoursePeriodicAssessment.Enabled = True Then

                If IsDeleteKey Then
                    isPressDelete = True
                End If
                Dim row As DataGridViewRow = sender.CurrentRow
                Dim index As Integer = dgvCoursePeriodicAssessment.Rows.IndexOf(row) + 1
                Dim tempIndex As Object = dgvCoursePeriodicAssessment.Rows(index).Cells(cxRemarks).Value
                Dim tempRemarkId As Object = dgvCoursePeriodicAssessment.Rows(index).Cells(cxRemarksId).Value
                updateGridStatus(dgvCoursePeriodicAssessment)
                If Not index = 0 And Not index = -1 And Not index = dgvCoursePeriodicAssessment.Rows.Count Then

                    If dgvCoursePeriodicAssessment.Rows(index - 1).Cells(cxRemarksId).Value <> Nothing And Not dgvCoursePeriodicAssessment.Rows(index).Cells(cxExists).Value = "True" Then
                        dgvCoursePeriodicAssessment.Rows(index).ReadOnly = False
                        dgvCoursePeriodicAssessment.Rows(index).DefaultCellStyle.BackColor = Color.White
                    ElseIf dgvCoursePeriodicAssessment.Rows(index).Cells(cxRemarks).Value <> Nothing Then
                        dgvCoursePeriodicAssessment.Rows(index).ReadOnly = False
                        dgvCoursePeriodicAssessment.Rows(index).DefaultCellStyle.BackColor = Color.White
                    Else
                        dgvCoursePeriodicAssessment.Rows(index).ReadOnly = True
                        dgvCoursePeriodicAssessment.Rows(index).DefaultCellStyle.BackColor = gInactiveRowColor
                    End If

                End If
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Save needs the same filters as View plus some remarks text. Save runs in one transaction and
    ''' commits before the form is reset; isTran makes sure Rollback runs only when a transaction
    ''' was actually begun and not yet committed.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim isTran As Boolean = False
        Try
            If isValidView() = True Then
                If isValidSave() Then
                    Me.Cursor = Cursors.WaitCursor
                    tranObj = conSchool.BeginTransaction      'begin save tran 
                    isTran = True

                    save(tranObj)
                    tranObj.Commit()

                    isTran = False
                    refreshForSave()
                    Me.Cursor = Cursors.Default
                    linklblShowMarks.Visible = False
                    frmRemarksEntryMarkDetails.Close()
                End If
            End If
        Catch ex As Exception
            If isTran Then
                tranObj.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Asks for confirmation, deletes the matching entries of every selected student in one
    ''' transaction, then resets the whole form including the combos.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim isTran As Boolean = False
        Try
            If isValidView() = True Then
                If uMsgBoxDelete(cnstFormCaption, "Remark Entry") Then
                    Me.Cursor = Cursors.WaitCursor
                    tranObj = conSchool.BeginTransaction
                    isTran = True
                    delete(tranObj)
                    tranObj.Commit()
                    isTran = False
                    refreshForm()
                    uMsgE("Deleted Succesfully")
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            If isTran Then
                tranObj.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Reopens the marks form as an MDI child; when its VALID is not 1 after Show, it is closed
    ''' again.
    ''' </summary>
    Private Sub linklblShowMarks_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linklblShowMarks.LinkClicked
        Try
            frmRemarksEntryMarkDetails.Close()
            frmRemarksEntryMarkDetails.FrmName = Me.Name
            frmRemarksEntryMarkDetails.MdiParent = MainMenu
            frmRemarksEntryMarkDetails.Show()
            If frmRemarksEntryMarkDetails.VALID = 1 Then
                frmRemarksEntryMarkDetails.BringToFront()
            Else : frmRemarksEntryMarkDetails.Close()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnCloseTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseTool.Click
        Try
            Me.Close()
            frmRemarksEntryMarkDetails.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Enter walks the filters in order: category, course, division, then term or the student
    ''' button.
    ''' </summary>
    Private Sub cboCategory_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCategory.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboDivision_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' A Final category has no term, so Enter on division goes straight to the student
                ' button.
                If cboCategory.SelectedValue = genumRemarksCategory.RmCatFinal Then
                    btnSelStudents.Focus()
                Else : cboTerm.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                ' A Term category has no trial, so Enter on term goes to the student button.
                If cboCategory.SelectedValue = genumRemarksCategory.RmCatTerm Then
                    btnSelStudents.Focus()
                Else : cboTrial.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSelStudents.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The marks form opened from here is closed together with this form.
    ''' </summary>
    Private Sub frmRemarksEntry_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        frmRemarksEntryMarkDetails.Close()
    End Sub
    ''' <summary>
    ''' When the user picks a term, the dependent trial or periodic list is refilled for the current
    ''' category and the grid and text are reset.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If ((Me.ActiveControl.Name = "cboTerm") And cboCourse.SelectedValue <> Nothing) Then
                    If cboCategory.SelectedValue = genumRemarksCategory.RmCatTrial Then
                        fillTrial()
                    ElseIf cboCategory.SelectedValue = genumRemarksCategory.RmCatPeriodAssessment Then
                        fillPeriodicalAssessment()
                    End If
                    initGrid()
                    txtRemarks.Clear()
                End If

            End If
            frmRemarksEntryMarkDetails.Close()
            linklblShowMarks.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Resets grid and text, then shows the modal selection panel. The result comes back in
    ''' gSelectStringId; the student box is reloaded only when the selection changed, and an empty
    ''' result resets the grid.
    ''' </summary>
    Private Sub btnSelStudents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelStudents.Click
        Try
            initGrid()
            txtRemarks.Clear()
            Me.Cursor = Cursors.WaitCursor
            frmSelectPanel1.BringToFront()
            frmSelectPanel1.pnlSms.Visible = True
            showStudents()
            If strSelCont <> gSelectStringId Then
                strSelCont = gSelectStringId
                loadStudents(strSelCont)
            End If
            If gSelectStringId = "" Then
                initGrid()
            End If
            Me.Cursor = Cursors.Default
            linklblShowMarks.Visible = False
            frmRemarksEntryMarkDetails.Close()

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
            Exit Sub
        End Try
    End Sub
End Class
