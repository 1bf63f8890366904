' Lets the user choose which trials of each internal assessment type feed a periodic assessment
' group for a selected course and term, with a target maximum score and whether several trials are
' averaged, taken as best, or stored as none. The selections cascade: the course fills the terms,
' the group sets the promotion filter for the assessment types, and the assessment type fills the
' checklist of trials. Add merges the checked trials into the in-memory table dtgridTrials and
' redraws the grid without touching the database. Save rebuilds dtgridTrials from the grid and
' diffs it against the stored rows in dtsavedTrials, inserting, updating and deleting header and
' detail rows in one transaction. Delete removes every stored row for the selection, and every
' write is refused once a final conversion exists for it.
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class frmCoursewisePeriodicalAssessment
    ''' <summary>
    ''' Also used as the permission key passed to isActionAvailable for the Save and Delete buttons
    ''' and as the title of the delete confirmation, so changing this text changes which permission
    ''' entries the buttons are checked against.
    ''' </summary>
    Const cnstFormCaption As String = "Periodic Assessment Conversion Settings"

    ''' <summary>
    ''' Number of blank rows that initFillGrid and fillGrid add up front so the grid looks full even
    ''' with few assignments; getGridTrials skips these padding rows because their
    ''' CoursePeriodicDetId cell stays empty.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25

    ''' <summary>
    ''' Column positions in dgvCoursePeriodicAssessment. They must stay in the same order as the
    ''' header arrays in initGrid and initFillGrid, where the id columns and PromotionBased get
    ''' width weight 0; every cell read and write in the grid code goes through these constants.
    ''' </summary>
    Const cxAssessmentId As Byte = 0
    Const cxTrialId As Byte = 1
    Const cxAssessment As Byte = 2
    Const cxTrial As Byte = 3
    Const cxConvertFunction As Byte = 4
    Const cxConvertScore As Byte = 5
    Const cxPromotionBased As Byte = 6
    Const cxCoursePeriodicId As Byte = 7
    Const cxCoursePeriodicDetId As Byte = 8


    ''' <summary>
    ''' Keys of the header row (USACoursePeriodicAssessment) and detail row
    ''' (USACoursePeriodicAssessmentDet) being written; save sets them per assessment and per trial,
    ''' and the grid Delete key handler copies them from the current row. -1 means no row.
    ''' </summary>
    Dim coursePeriodicalId As Long = -1
    Dim coursePeriodicalDetId As Long = -1
    ''' <summary>
    ''' Results of getCourseAssessmentTrialId, read by getConvertMaxMarkTrial to fetch the trial's
    ''' maximum mark; all reset to -1 when no matching subject trial exists, which makes the
    ''' follow-up query find nothing.
    ''' </summary>
    Dim courseSubTrialId As Long = -1
    Dim courseSubAssessmentId As Long = -1
    Dim coursePartId As Long = -1
    Dim coursePeriodicAssessmentId As Long = -1
    Dim courseAssessmentId As Long = -1
    ''' <summary>
    ''' Conversion code of the first stored row for the selected assessment type, set by the
    ''' checklist handler: A means average, B means best, anything else is treated as none.
    ''' </summary>
    Dim convertfunction As String
    ''' <summary>
    ''' PromotionBased value of the chosen periodic assessment group, read when the group combo
    ''' changes. fillAssessment and fillGrid compare USACourseSubjectAssessment.ConsiderPromotion
    ''' with it, so only assessments matching the group's promotion setting are listed; it has to be
    ''' loaded before those queries run.
    ''' </summary>
    Dim considerpromotion As String

    ''' <summary>
    ''' Shared scratch query text and result table; getCourseAssessmentTrialId,
    ''' getConvertMaxMarkTrial and getslOrder each overwrite them, so their contents mean something
    ''' only right after the method that filled them.
    ''' </summary>
    Dim strQry As String
    Dim dt As New DataTable
    Dim ctrl As ComboBox
    Dim strtag As String
    Dim strsplit() As String
    Dim selectTrials As String

    Dim dgvRowIndex As Integer = 0

    ''' <summary>
    ''' Rows already stored for the current course, term and group, as returned by getSavedTrials.
    ''' Reloaded on assessment type and checklist changes and just before save and delete; save
    ''' diffs the grid against it to decide inserts, updates and deletions.
    ''' </summary>
    Dim dtsavedTrials As New DataTable
    Dim drsavedTrials() As DataRow

    ''' <summary>
    ''' Working set of assignments shown in the grid, one row per assessment type and trial. Rows
    ''' created by Add carry -1 in both id columns until saved; btnSave_Click rebuilds this table
    ''' from the grid before saving.
    ''' </summary>
    Dim dtgridTrials As New DataTable
    Dim drgridTrials() As DataRow
    Dim dtAssessments As New DataTable

    Dim coursenineId As Long
    Dim coursetenId As Long
    Dim strconvertfunction As String
    Dim strassessmnetId As String

    Dim strconvertscore As String = ("")

#Region "Initialisation"
    ''' <summary>
    ''' Sets the title icon and the grid layout, then refreshForm loads the combos, clears the
    ''' inputs and pads the grid with blank rows.
    ''' </summary>
    Private Sub init()
        initForm()
        initGrid()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Rebinds the term list to every term ordered by TermOrder and empties the assessment type
    ''' list through the always-false WHERE 1=2 filter, so assessment types appear only once a group
    ''' is chosen and fillAssessment runs.
    ''' </summary>
    Private Sub initCombo()

        cboTerm.DataSource = Nothing
        ucboFillBySort("TermId", "TermName", "USATermMaster", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)

        cboAssessmentType.DataSource = Nothing
        ucboFillBySort("AssessmentId", "AssessmentName", "USAAssessmentMaster WHERE 1=2 ", Me.cboAssessmentType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub

    ''' <summary>
    ''' Recreates the in-memory assignment table with the eight columns that addGridview, save and
    ''' the grid Delete key handler read by name. The columns are added without a type, so
    ''' DataColumn defaults them to String and ids are held as text.
    ''' </summary>
    Private Sub initDt()
        dtgridTrials.Columns.Clear()
        dtgridTrials.Rows.Clear()
        dtgridTrials.Columns.Add("AssessmentId")
        dtgridTrials.Columns.Add("AssessmentShort")
        dtgridTrials.Columns.Add("TrialId")
        dtgridTrials.Columns.Add("TrialName")
        dtgridTrials.Columns.Add("ConvertScore")
        dtgridTrials.Columns.Add("ConvertFunction")
        dtgridTrials.Columns.Add("CoursePeriodicId")
        dtgridTrials.Columns.Add("CoursePeriodicDetId")
    End Sub

    ''' <summary>
    ''' Header text, width weights, alignment and sorting are set per column in cx order; only the
    ''' To Max. score is centred, and no column is sortable, so the grid keeps the row order the
    ''' code writes.
    ''' </summary>
    Private Sub initGrid()
        uDgdfillHeader(dgvCoursePeriodicAssessment, {"AssessmentId", "TrialId", "Assessment Type", "Assessment", "Convert", "To Max.", "PromotionBased", "CoursePeriodicId", "CoursePeriodicDetId"})
        uDgdSetColumnWidthAuto(dgvCoursePeriodicAssessment, {0, 0, 3, 2, 1, 1, 0, 0, 0})
        udgdColumnAlign(dgvCoursePeriodicAssessment, DataGridViewContentAlignment.MiddleLeft, {cxAssessmentId, cxTrialId, cxAssessment, cxTrial, cxConvertFunction, cxPromotionBased, cxCoursePeriodicId, cxCoursePeriodicDetId})
        udgdColumnAlign(dgvCoursePeriodicAssessment, DataGridViewContentAlignment.MiddleCenter, {cxConvertScore})
        udgdColumnNotSortable(dgvCoursePeriodicAssessment, {cxAssessmentId, cxTrialId, cxAssessment, cxTrial, cxConvertScore, cxConvertFunction, cxPromotionBased, cxCoursePeriodicId, cxCoursePeriodicDetId})

        With dgvCoursePeriodicAssessment
            ' The Assessment column takes the remaining width; the display columns are read-only,
            ' so their values change only through Add, the Delete key handler and reloads.
            .Columns(cxAssessment).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Columns(cxAssessment).ReadOnly = True
            .Columns(cxTrial).ReadOnly = True
            .Columns(cxConvertScore).ReadOnly = True
            .Columns(cxConvertFunction).ReadOnly = True

        End With


    End Sub

    ''' <summary>
    ''' Rebuilds the grid's columns from scratch and leaves cnstGridMinRows empty rows. Because the
    ''' columns are recreated, only the column settings repeated here apply to them; grid-wide flags
    ''' set in initGrid, such as FullRowSelect and AllowUserToAddRows, stay in effect.
    ''' </summary>
    Private Sub initFillGrid()
        dgvCoursePeriodicAssessment.Columns.Clear()

        uDgdfillHeader(dgvCoursePeriodicAssessment, {"AssessmentId", "TrialId", "Assessment Type", "Assessment", "Convert", "To Max.", "PromotionBased", "CoursePeriodicId", "CoursePeriodicDetId"})
        uDgdSetColumnWidthAuto(dgvCoursePeriodicAssessment, {0, 0, 3, 2, 1, 1, 0, 0, 0})
        udgdColumnAlign(dgvCoursePeriodicAssessment, DataGridViewContentAlignment.MiddleLeft, {cxAssessmentId, cxTrialId, cxAssessment, cxTrial, cxConvertFunction, cxPromotionBased, cxCoursePeriodicId, cxCoursePeriodicDetId})
        udgdColumnAlign(dgvCoursePeriodicAssessment, DataGridViewContentAlignment.MiddleCenter, {cxConvertScore})
        udgdColumnNotSortable(dgvCoursePeriodicAssessment, {cxAssessmentId, cxTrialId, cxAssessment, cxTrial, cxConvertScore, cxConvertFunction, cxPromotionBased, cxCoursePeriodicId, cxCoursePeriodicDetId})
        With dgvCoursePeriodicAssessment
            .RowHeadersVisible = False
            .Rows.Add(cnstGridMinRows)
            ' Gives the current row a white, editable style after the blank rows are added; the
            ' column-level ReadOnly settings below still lock the display columns.
            .CurrentRow.DefaultCellStyle.BackColor = Color.White
            .CurrentRow.ReadOnly = False
            .Columns(cxAssessment).ReadOnly = True
            .Columns(cxTrial).ReadOnly = True
            .Columns(cxConvertScore).ReadOnly = True
            .Columns(cxConvertFunction).ReadOnly = True
        End With
    End Sub

#End Region

#Region "Procedure"

#Region "FillCombo"

    ''' <summary>
    ''' Courses are listed in CourseOrder; changing the selection starts the cascade in
    ''' cboCourse_SelectedIndexChanged.
    ''' </summary>
    Private Sub fillCourse()
        Me.cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", Me.cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    ''' <summary>
    ''' Without a selected course, the term list is emptied through WHERE 1=2. Otherwise only terms
    ''' with at least one subject trial under some part of that course are listed, and DISTINCT
    ''' collapses the one-row-per-trial join to one row per term.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", " USATermMaster INNER JOIN ((((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId WHERE Courses.CourseId =" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Every periodic assessment group is listed, without filtering by course or term, so one group
    ''' can be configured for any course and term.
    ''' </summary>
    Private Sub fillPeriodicAssessment()

        cboPeriodicaAssessmentGroup.DataSource = Nothing
        ucboFillBySort("PeriodicAssessmentId", "PeriodicAssessment", "USAPeriodicAssessment", Me.cboPeriodicaAssessmentGroup, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

    End Sub

    Private Sub fillAssessment()
        cboAssessmentType.DataSource = Nothing

        If cboPeriodicaAssessmentGroup.SelectedValue = -99999L Then
            ucboFillBySort("USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort", " ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE 1=2", cboAssessmentType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubjectAssessment.AssessmentId", "USAAssessmentMaster.AssessmentShort", " ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId WHERE USAAssessmentMaster.AssessmentType = 'I' " & " And USACoursePart.PartId = " & gcnstPart1Id & " And Courses.CourseId = " & cboCourse.SelectedValue & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & " And USACourseSubjectAssessment.ConsiderPromotion =" & strSQL(considerpromotion), cboAssessmentType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        End If


    End Sub

    ''' <summary>
    ''' Binds the checklist to the distinct trials of the chosen assessment type for the course,
    ''' term and part, showing TrialName and keeping TrialId as the value that getTrialId, addRow
    ''' and the assessment handler read back. The list is cleared first, so choosing no assessment
    ''' type, or one without trials, leaves it empty.
    ''' </summary>
    Private Sub fillTrial()
        chklistAssessment.DataSource = Nothing

        If cboAssessmentType.SelectedValue <> -99999L Then
            Dim dtTrials As DataTable
            dtTrials = getDataTable("SELECT DISTINCT USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USAAssessmentMaster.AssessmentType" & vbCrLf & "FROM USAAssessmentMaster INNER JOIN (USATrialMaster INNER JOIN ((((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId " & vbCrLf & "WHERE USAAssessmentMaster.AssessmentType = 'I' " & " And USACoursePart.PartId = " & gcnstPart1Id & "  And Courses.CourseId = " & cboCourse.SelectedValue & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & " And USACourseSubjectAssessment.AssessmentId= " & cboAssessmentType.SelectedValue, conSchool, Nothing)
            If dtTrials.Rows.Count > 0 Then
                chklistAssessment.DataSource = dtTrials
                chklistAssessment.DisplayMember = "TrialName"
                chklistAssessment.ValueMember = "TrialId"
            Else
                chklistAssessment.DataSource = Nothing
            End If
        End If
    End Sub

    Private Sub fillGrid()
        Dim DtViewAns As New DataTable
        Dim strQry As String
        strQry = "SELECT DISTINCT USACoursePeriodicAssessment.AssessmentId, USATrialMaster.TrialId, USAAssessmentMaster.AssessmentShort, USATrialMaster.TrialName, USACoursePeriodicAssessmentDet.ConvertScore, USACoursePeriodicAssessmentDet.ConvertFunction, USACourseSubjectAssessment.ConsiderPromotion, USACoursePeriodicAssessment.PeriodicOrder, USACoursePeriodicAssessment.CoursePeriodicId, USACoursePeriodicAssessmentDet.CoursePeriodicDetId, USAPeriodicAssessment.PromotionBased" & vbCrLf & "FROM (USATrialMaster INNER JOIN (USATermMaster INNER JOIN ((((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACoursePeriodicAssessment ON Courses.CourseId = USACoursePeriodicAssessment.CourseId) ON USAAssessmentMaster.AssessmentId = USACoursePeriodicAssessment.AssessmentId) INNER JOIN USACourseSubject ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USACoursePart.CoursePartId = USACourseSubject.CoursePartId)) INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId) ON USATermMaster.TermId = USACoursePeriodicAssessment.TermId) ON USATrialMaster.TrialId = USACoursePeriodicAssessmentDet.TrialId) INNER JOIN USAPeriodicAssessment ON USACoursePeriodicAssessment.PeriodicAssessmentId = USAPeriodicAssessment.PeriodicAssessmentId" & vbCrLf & "WHERE ((USAAssessmentMaster.AssessmentType)='I') " & vbCrLf & "And Courses.CourseId =" & Me.cboCourse.SelectedValue & " And USATermMaster.TermId=" & Me.cboTerm.SelectedValue & " And USACoursePeriodicAssessment.PeriodicAssessmentId=" & Me.cboPeriodicaAssessmentGroup.SelectedValue & " And USACourseSubjectAssessment.ConsiderPromotion =" & strSQL(considerpromotion) & " ORDER BY AssessmentShort,USATrialMaster.TrialName"

        DtViewAns = getDataTable(strQry, Nothing, Nothing)
        With dgvCoursePeriodicAssessment
            ' Clearing and then padding means stored rows overwrite the first padding rows, and
            ' past cnstGridMinRows one row is added per record: 30 records give rows 0 to 29, and
            ' 25 records leave no blank row.
            .Rows.Clear()
            .Rows.Add(cnstGridMinRows)

            For intRow As Integer = 0 To DtViewAns.Rows.Count - 1

                If intRow >= .Rows.Count Then
                    .Rows.Add()
                End If

                .Rows(intRow).Cells(cxAssessmentId).Value = DtViewAns.Rows(intRow)("AssessmentId")
                .Rows(intRow).Cells(cxTrialId).Value = DtViewAns.Rows(intRow)("TrialId")
                .Rows(intRow).Cells(cxAssessment).Value = DtViewAns.Rows(intRow)("AssessmentShort")
                .Rows(intRow).Cells(cxTrial).Value = DtViewAns.Rows(intRow)("TrialName")
                .Rows(intRow).Cells(cxConvertFunction).Value = DtViewAns.Rows(intRow)("ConvertFunction")
                .Rows(intRow).Cells(cxPromotionBased).Value = DtViewAns.Rows(intRow)("PromotionBased")

                ' Stored codes become labels: A shows Average, B shows Best and any other code
                ' shows None. getGridTrials reverses this mapping, so both have to change
                ' together.
                If DtViewAns.Rows(intRow)("ConvertFunction") = "A" Then
                    .Rows(intRow).Cells(cxConvertFunction).Value = "Average"
                ElseIf DtViewAns.Rows(intRow)("ConvertFunction") = "B" Then
                    .Rows(intRow).Cells(cxConvertFunction).Value = "Best"
                Else
                    .Rows(intRow).Cells(cxConvertFunction).Value = "None"
                End If
                .Rows(intRow).Cells(cxConvertScore).Value = DtViewAns.Rows(intRow)("ConvertScore")
                .Rows(intRow).Cells(cxCoursePeriodicId).Value = DtViewAns.Rows(intRow)("CoursePeriodicId")
                .Rows(intRow).Cells(cxCoursePeriodicDetId).Value = DtViewAns.Rows(intRow)("CoursePeriodicDetId")

            Next

            DtViewAns.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Resets the whole form: reloads courses and groups, clears the inputs and radios, then
    ''' initCombo empties the dependent term and assessment lists, initDt empties dtgridTrials and
    ''' initFillGrid blanks the grid. Button state is reapplied last from the user's permissions.
    ''' </summary>
    Private Sub refreshForm()
        fillCourse()
        fillPeriodicAssessment()
        txtGroupOrder.Text = ""
        txtToMax.Text = ""
        chklistAssessment.DataSource = Nothing
        txtToMax.ReadOnly = False
        rbtAverage.Checked = False
        rbtBest.Checked = False
        ' Bold marks the chosen conversion function; both radios go back to regular whenever the
        ' choice is cleared.
        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        gbxConvertFunction.Enabled = False
        cboCourse.Select()
        initCombo()
        initDt()
        initFillGrid()

        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)

    End Sub

    ''' <summary>
    ''' Runs after a committed save. Course, term and group stay selected, so fillAssessment and
    ''' fillGrid reload the list and the grid from the database; the per-assessment inputs are
    ''' cleared, controls are re-enabled, and Save and Delete are then limited again by permission.
    ''' </summary>
    Private Sub saveRefresh()
        fillAssessment()
        fillGrid()
        rbtAverage.Checked = False
        rbtBest.Checked = False
        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        txtToMax.Text = ""
        txtToMax.ReadOnly = False
        gbxConvertFunction.Enabled = False
        cboAssessmentType.Select()
        chklistAssessment.DataSource = Nothing

        uEnableControls(True, cboCourse, cboTerm, dgvCoursePeriodicAssessment, cboPeriodicaAssessmentGroup, txtGroupOrder, cboAssessmentType, btnSave, btnDelete)
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' Clears only the per-assessment inputs after a successful Add, leaving course, term, group,
    ''' group order and the grid untouched so the next assessment type can be added to the same
    ''' group.
    ''' </summary>
    Private Sub addRefresh()
        cboAssessmentType.SelectedValue = -99999
        chklistAssessment.DataSource = Nothing
        uTxtClear(txtToMax)
        cboAssessmentType.Focus()
        rbtAverage.Checked = False
        rbtBest.Checked = False
        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
        rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
    End Sub

#End Region

#Region "IsFunction"

    ''' <summary>
    ''' Returns True when no trial in the checklist is checked. The loop sets True for each
    ''' unchecked item and stops with False at the first checked one. With an empty checklist the
    ''' loop never runs and the Boolean keeps its default False.
    ''' </summary>
    Private Function isTrialNotChecked() As Boolean
        Dim blnreturn As Boolean
        For i As Integer = 0 To Me.chklistAssessment.Items.Count - 1

            If chklistAssessment.GetItemChecked(i) Then
                blnreturn = False
                Exit For
            Else
                blnreturn = True
            End If
        Next

        ' This branch leaves the value as it was; the result is simply what the loop set.
        If blnreturn = True Then
            blnreturn = True
        Else
            blnreturn = False
        End If

        Return blnreturn
    End Function

    ''' <summary>
    ''' Looks for any USAPeriodicAssessmentFinal row for the selected course, term and group,
    ''' reached through the course's subjects. ExecuteScalar returns the first column of the first
    ''' row, the constant 1 when a row exists and Nothing otherwise, so the result is True only when
    ''' a final conversion is recorded. It runs on conSchool without a transaction, and every caller
    ''' here runs it before one is begun.
    ''' </summary>
    Private Function isExistFinalConversion() As Boolean
        Dim Str As String
        Dim cmd As New OleDbCommand
        Dim returnvalue As Boolean
        Str = "SELECT 1" & vbCrLf & "FROM  (((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACoursePeriodicAssessment ON Courses.CourseId = USACoursePeriodicAssessment.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON (USAPeriodicAssessmentFinal.PeriodicAssessmentId = USACoursePeriodicAssessment.PeriodicAssessmentId) AND (USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId)" & vbCrLf & "WHERE (((Courses.CourseID)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePeriodicAssessment.PeriodicAssessmentId)=" & cboPeriodicaAssessmentGroup.SelectedValue & "))"
        cmd = New OleDbCommand(Str, conSchool)
        If cmd.ExecuteScalar = 1 Then
            returnvalue = True

        Else
            returnvalue = False

        End If

        Return returnvalue

    End Function


    ''' <summary>
    ''' Checks the Add inputs in screen order and stops at the first problem, showing a message and
    ''' focusing the control to correct. The database check for a final conversion comes last, so it
    ''' runs only when every input is filled.
    ''' </summary>
    Private Function isValidAdd() As Boolean
        If cboCourse.SelectedValue = -99999L Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999L Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboPeriodicaAssessmentGroup.SelectedValue = -99999L Then
            uMsgE(" Select Periodic Assessment Group")
            cboPeriodicaAssessmentGroup.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtGroupOrder.Text) Then
            uMsgE(" Enter Group Order")
            txtGroupOrder.Focus()
            Return False
        ElseIf cboAssessmentType.SelectedValue = -99999L Then
            uMsgE(" Select Assessment Type")
            cboAssessmentType.Focus()
            Return False
        ElseIf isTrialNotChecked() Then
            uMsgE("Select Assessment")
            chklistAssessment.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtToMax.Text) Then
            uMsgE(" Enter 'To Max.'")
            txtToMax.Focus()
            Return False
        ElseIf isExistFinalConversion() Then
            uMsgE("Can't Add; Periodic Assessment Conversion already done.")
            cboPeriodicaAssessmentGroup.Focus()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Save needs course, term, group and group order but not an assessment type or trials, because
    ''' it writes what is already in the grid. It refuses only when both the stored rows and the
    ''' grid rows are empty; btnSave_Click rebuilds dtgridTrials from the grid before this runs,
    ''' while dtsavedTrials still holds the copy loaded most recently.
    ''' </summary>
    Private Function isValidSave() As Boolean

        If cboCourse.SelectedValue = -99999L Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999L Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboPeriodicaAssessmentGroup.SelectedValue = -99999L Then
            uMsgE(" Select Periodic Assessment Group")
            cboPeriodicaAssessmentGroup.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtGroupOrder.Text) Then
            uMsgE(" Enter Group Order")
            txtGroupOrder.Focus()
            Return False
        ElseIf dtsavedTrials.Rows.Count = 0 And dtgridTrials.Rows.Count = 0 Then
            uMsgE(" No data to save")
            cboAssessmentType.Focus()
            Return False
        ElseIf isExistFinalConversion() Then
            uMsgE("Can't Save; Periodic Assessment Conversion already done.")
            cboPeriodicaAssessmentGroup.Focus()
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Deletion needs stored rows for the selection, which btnDelete_Click reloads just before
    ''' calling this, and no recorded final conversion.
    ''' </summary>
    Private Function isValidDelete() As Boolean

        If dtsavedTrials.Rows.Count = 0 Then
            uMsgE(" No saved data to delete")
            cboAssessmentType.Focus()
            Return False
        ElseIf isExistFinalConversion() Then
            uMsgE("Can't Delete; Periodic Assessment Conversion already done.")
            cboPeriodicaAssessmentGroup.Focus()
            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region "GetFunction"

    ''' <summary>
    ''' Joins the TrialId of every checked item into a comma list in the checklist's Tag; checking
    ''' trials 4 and 7 gives 4,7. Checked items are DataRowView rows of the bound trial table, which
    ''' is why they can be indexed by column name. getCourseAssessmentTrialId puts the list into an
    ''' SQL IN clause.
    ''' </summary>
    Private Sub getTrialId()
        chklistAssessment.Tag = ""
        For i As Integer = 0 To chklistAssessment.CheckedItems.Count - 1
            If chklistAssessment.Tag = "" Then
                chklistAssessment.Tag = chklistAssessment.CheckedItems.Item(i)("TrialId").ToString()
            Else
                chklistAssessment.Tag += "," & chklistAssessment.CheckedItems.Item(i)("TrialId").ToString()
            End If
        Next
    End Sub

    Private Sub getCourseAssessmentTrialId()

        ' Runs only with a term, an assessment type and a trial list in Tag. With several trials
        ' checked, the query can return several rows, and only the first row's ids are kept, so
        ' the maximum mark shown later comes from that one trial.
        If cboTerm.SelectedValue <> -99999L And cboAssessmentType.SelectedValue <> -99999L And chklistAssessment.Tag <> Nothing Then
            strQry = "Select CourseSubjectTrialId,USACourseSubjectTrial.CourseSubjectAssessmentId,PartId" & vbCrLf & "    FROM ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf & "     WHERE Courses.CourseId =" & cboCourse.SelectedValue & "And USACourseSubjectAssessment.AssessmentId=" & cboAssessmentType.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId in (" & chklistAssessment.Tag & ")"
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                courseSubTrialId = dt.Rows(0)("CourseSubjectTrialId")
                courseSubAssessmentId = dt.Rows(0)("CourseSubjectAssessmentId")
                coursePartId = dt.Rows(0)("PartId")
            Else
                courseSubTrialId = -1
                courseSubAssessmentId = -1
                coursePartId = -1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills To Max. with the MaxMark of the subject trial found by getCourseAssessmentTrialId, so
    ''' it has to run right after that method. When the ids are -1 or no row matches, the box is
    ''' cleared; either way it stays editable.
    ''' </summary>
    Private Sub getConvertMaxMarkTrial()

        If cboAssessmentType.SelectedValue <> -99999L And cboTerm.SelectedValue <> -99999L And chklistAssessment.Tag <> Nothing Then

            strQry = "Select MaxMark from USACourseSubjectTrial Where CourseSubjectTrialId = " & courseSubTrialId & " And CourseSubjectAssessmentId =" & courseSubAssessmentId
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                txtToMax.Text = dt.Rows(0)("MaxMark")
                txtToMax.ReadOnly = False
            Else
                txtToMax.Text = ""
                txtToMax.ReadOnly = False
            End If

        End If
    End Sub


    ''' <summary>
    ''' Proposes the group order. If the course and term have no groups yet, MAX returns a single
    ''' NULL row and the order is 1. If the chosen group is already stored, its own order is shown;
    ''' otherwise the next one after the highest is proposed. Example: orders 1 and 2 exist and the
    ''' chosen group is new, so 3 is shown. Without course, term and group, the box is cleared.
    ''' </summary>
    Private Sub getslOrder()

        Dim cmd As New SqlClient.SqlCommand
        Dim intslOrder As Integer
        dt = New DataTable
        If cboCourse.SelectedValue <> -99999L And cboTerm.SelectedValue <> -99999L And cboPeriodicaAssessmentGroup.SelectedValue <> -99999L Then

            strQry = "SELECT MAX(PeriodicOrder) as PeriodicOrder FROM USACoursePeriodicAssessment Where CourseId= " & cboCourse.SelectedValue & "And TermId=" & cboTerm.SelectedValue

            dt = getDataTable(strQry, conSchool, Nothing)
            If IsDBNull(dt.Rows(0)("PeriodicOrder")) Then
                intslOrder = 1
                txtGroupOrder.Text = intslOrder
                Exit Sub
            Else
                intslOrder = dt.Rows(0)("PeriodicOrder")
            End If

            strQry = "SELECT PeriodicOrder FROM USACoursePeriodicAssessment Where CourseId= " & cboCourse.SelectedValue & "And TermId=" & cboTerm.SelectedValue & " And PeriodicAssessmentId =" & cboPeriodicaAssessmentGroup.SelectedValue
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                txtGroupOrder.Text = dt.Rows(0)("PeriodicOrder")
            Else
                intslOrder = intslOrder + 1
                txtGroupOrder.Text = intslOrder
            End If

        Else
            uTxtClear(txtGroupOrder)
        End If

    End Sub

    ''' <summary>
    ''' Returns every stored header and detail row for the selected course, term and group, with
    ''' ids, names, conversion values and PeriodicOrder. Unlike fillGrid, it does not filter by
    ''' assessment type or promotion setting, so it is the full set that save compares against and
    ''' delete validation checks.
    ''' </summary>
    Private Function getSavedTrials() As DataTable

        Dim dtGridView As New DataTable

        dtGridView = getDataTable("SELECT DISTINCT USACoursePeriodicAssessment.AssessmentId, USACoursePeriodicAssessment.AssessmentId, USAAssessmentMaster.AssessmentShort, USACoursePeriodicAssessmentDet.TrialId, USATrialMaster.TrialName, USACoursePeriodicAssessmentDet.ConvertScore, USACoursePeriodicAssessmentDet.ConvertFunction, USACoursePeriodicAssessmentDet.CoursePeriodicDetId, USACoursePeriodicAssessment.PeriodicOrder, USACoursePeriodicAssessment.CoursePeriodicId" & vbCrLf & "FROM USATrialMaster INNER JOIN (USAAssessmentMaster INNER JOIN (USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId) ON USAAssessmentMaster.AssessmentId = USACoursePeriodicAssessment.AssessmentId) ON USATrialMaster.TrialId = USACoursePeriodicAssessmentDet.TrialId" & vbCrLf & "WHERE CourseId =" & cboCourse.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And PeriodicAssessmentId=" & cboPeriodicaAssessmentGroup.SelectedValue, conSchool, Nothing)

        Return dtGridView

    End Function

    ''' <summary>
    ''' Rebuilds the assignment table from the grid, keeping only rows whose CoursePeriodicDetId
    ''' cell holds a value: padding rows have none, while stored rows and newly added rows, which
    ''' hold -1, do. Labels are turned back into A, B or N. Rows are addressed by the grid index i,
    ''' which relies on the filled rows forming a block that starts at row 0, as fillGrid and
    ''' addGridview write them.
    ''' </summary>
    Private Function getGridTrials() As DataTable
        Dim dtGrid As New DataTable

        dtGrid.Columns.Clear()
        dtGrid.Rows.Clear()
        dtGrid.Columns.Add("AssessmentId")
        dtGrid.Columns.Add("AssessmentShort")
        dtGrid.Columns.Add("TrialId")
        dtGrid.Columns.Add("TrialName")
        dtGrid.Columns.Add("ConvertScore")
        dtGrid.Columns.Add("ConvertFunction")
        dtGrid.Columns.Add("CoursePeriodicId")
        dtGrid.Columns.Add("CoursePeriodicDetId")

        With dgvCoursePeriodicAssessment
            For i As Integer = 0 To .Rows.Count - 1
                If .Rows(i).Cells(cxCoursePeriodicDetId).Value <> Nothing Then
                    dtGrid.Rows.Add()
                    dtGrid.Rows(i)("AssessmentId") = .Rows(i).Cells(cxAssessmentId).Value
                    dtGrid.Rows(i)("AssessmentShort") = .Rows(i).Cells(cxAssessment).Value
                    dtGrid.Rows(i)("TrialId") = .Rows(i).Cells(cxTrialId).Value
                    dtGrid.Rows(i)("TrialName") = .Rows(i).Cells(cxTrial).Value
                    dtGrid.Rows(i)("ConvertScore") = .Rows(i).Cells(cxConvertScore).Value
                    If .Rows(i).Cells(cxConvertFunction).Value = "Average" Then
                        dtGrid.Rows(i)("ConvertFunction") = "A"
                    ElseIf .Rows(i).Cells(cxConvertFunction).Value = "Best" Then
                        dtGrid.Rows(i)("ConvertFunction") = "B"
                    Else
                        dtGrid.Rows(i)("ConvertFunction") = "N"
                    End If
                    dtGrid.Rows(i)("CoursePeriodicId") = .Rows(i).Cells(cxCoursePeriodicId).Value
                    dtGrid.Rows(i)("CoursePeriodicDetId") = .Rows(i).Cells(cxCoursePeriodicDetId).Value
                End If
            Next
        End With
        Return dtGrid
    End Function


#End Region

#Region "AddFunction"

    ''' <summary>
    ''' Appends one pending row for the checked trial at position index in CheckedItems, taking the
    ''' assessment type from the combo and the same To Max. value for every trial. A checked Average
    ''' radio stores A, Best stores B, and neither stores N. Both ids are -1; save chooses between
    ''' insert and update by matching assessment and trial against the stored rows, not by these
    ''' ids.
    ''' </summary>
    Private Sub addRow(ByVal index As Integer)
        Dim NewDgvRow As DataRow
        NewDgvRow = dtgridTrials.NewRow
        NewDgvRow("AssessmentId") = cboAssessmentType.SelectedValue
        NewDgvRow("AssessmentShort") = cboAssessmentType.Text
        NewDgvRow("TrialId") = Me.chklistAssessment.CheckedItems.Item(index)("TrialId")
        NewDgvRow("TrialName") = Me.chklistAssessment.CheckedItems.Item(index)("TrialName")
        NewDgvRow("ConvertScore") = txtToMax.Text
        If rbtAverage.Checked = True Then
            NewDgvRow("ConvertFunction") = "A"
        ElseIf rbtBest.Checked = True Then
            NewDgvRow("ConvertFunction") = "B"
        Else
            NewDgvRow("ConvertFunction") = "N"
        End If
        NewDgvRow("CoursePeriodicId") = -1L
        NewDgvRow("CoursePeriodicDetId") = -1L
        dtgridTrials.Rows.Add(NewDgvRow)
    End Sub

    ''' <summary>
    ''' Merges the checked trials of the current assessment type into dtgridTrials. Rows already
    ''' held for that assessment are removed first and all checked trials are added again, so Add
    ''' replaces rather than duplicates. Example: assessment 5 held trials 1 and 2; checking 2 and 3
    ''' and pressing Add leaves assessment 5 with trials 2 and 3, both carrying -1 ids.
    ''' </summary>
    Private Sub addGridview()

        If isTrialNotChecked() = False Then
            Dim drgridTrials() As DataRow
            drgridTrials = dtgridTrials.Select("AssessmentId=" & cboAssessmentType.SelectedValue)
            If drgridTrials.Count = 0 Then
                For i As Integer = 0 To Me.chklistAssessment.CheckedItems.Count - 1
                    addRow(i)
                Next
            Else
                For i As Integer = 0 To drgridTrials.Count - 1
                    dtgridTrials.Rows.Remove(drgridTrials(i))
                Next
                For i As Integer = 0 To Me.chklistAssessment.CheckedItems.Count - 1
                    addRow(i)
                Next
            End If

            ' The grid is redrawn in table order without padding rows; each assessment's rows are
            ' appended together, so they stay adjacent for the merged painting of the Assessment
            ' column.
            dgvCoursePeriodicAssessment.Rows.Clear()
            For i As Integer = 0 To dtgridTrials.Rows.Count - 1
                dgvCoursePeriodicAssessment.Rows.Add()
                dgvCoursePeriodicAssessment.Rows(i).Cells(cxAssessmentId).Value = dtgridTrials.Rows(i)("AssessmentId")
                dgvCoursePeriodicAssessment.Rows(i).Cells(cxAssessment).Value = dtgridTrials.Rows(i)("AssessmentShort")
                dgvCoursePeriodicAssessment.Rows(i).Cells(cxTrialId).Value = dtgridTrials.Rows(i)("TrialId")
                dgvCoursePeriodicAssessment.Rows(i).Cells(cxTrial).Value = dtgridTrials.Rows(i)("TrialName")
                dgvCoursePeriodicAssessment.Rows(i).Cells(cxConvertScore).Value = dtgridTrials.Rows(i)("ConvertScore")

                If dtgridTrials.Rows(i)("ConvertFunction") = "A" Then
                    dgvCoursePeriodicAssessment.Rows(i).Cells(cxConvertFunction).Value = "Average"
                ElseIf dtgridTrials.Rows(i)("ConvertFunction") = "B" Then
                    dgvCoursePeriodicAssessment.Rows(i).Cells(cxConvertFunction).Value = "Best"
                Else
                    dgvCoursePeriodicAssessment.Rows(i).Cells(cxConvertFunction).Value = "None"
                End If

                dgvCoursePeriodicAssessment.Rows(i).Cells(cxCoursePeriodicId).Value = dtgridTrials.Rows(i)("CoursePeriodicId")
                dgvCoursePeriodicAssessment.Rows(i).Cells(cxCoursePeriodicDetId).Value = dtgridTrials.Rows(i)("CoursePeriodicDetId")

                dgvRowIndex += 1

            Next i
        End If

    End Sub

#End Region


#Region "Save"

    ''' <summary>
    ''' Writes dtgridTrials to the database inside tranObj, comparing it with dtsavedTrials. For
    ''' each distinct assessment it updates the stored header or inserts one with a fresh id, then
    ''' updates or inserts one detail row per trial, and finally deletes stored details the grid no
    ''' longer holds. Any exception propagates to btnSave_Click, which rolls the transaction back,
    ''' so nothing from a failed run is committed.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)
        Dim ht As New Hashtable
        Dim strAssessmentId As String = String.Empty
        Dim strTrialId As String = String.Empty
        Dim drfound() As DataRow
        Dim drDetFound() As DataRow
        Dim drSavedFound() As DataRow
        Dim drDeleteFound() As DataRow
        Dim dtFound As New DataTable
        Dim dtAnds As New DataTable

        If dtgridTrials.Rows.Count > 0 Then
            ' ToTable with True returns distinct values; the assessment and trial ids are then
            ' joined into comma lists for the IN filters of the deletion step, so assessments 5
            ' and 8 give 5,8 once the trailing comma is trimmed.
            dtAssessments = dtgridTrials.DefaultView.ToTable(True, "AssessmentId")
            dtAnds = dtgridTrials.DefaultView.ToTable(True, "TrialId")
            For ibyAssessment As Integer = 0 To dtAssessments.Rows.Count - 1
                strAssessmentId &= dtAssessments.Rows(ibyAssessment)("AssessmentId") & ","

            Next ibyAssessment
            strAssessmentId = strAssessmentId.TrimEnd(",")

            For ibyTrial As Integer = 0 To dtAnds.Rows.Count - 1
                strTrialId &= dtAnds.Rows(ibyTrial)("TrialId") & ","

            Next ibyTrial
            strTrialId = strTrialId.TrimEnd(",")

            For ibyGridAssessmentCount As Integer = 0 To dtAssessments.Rows.Count - 1

                ' Stored rows of this assessment are copied into dtFound. CopyToDataTable throws
                ' on an empty array, so an empty table is used instead, which sends the assessment
                ' down the insert path.
                drSavedFound = dtsavedTrials.Select("AssessmentId= " & dtAssessments.Rows(ibyGridAssessmentCount)("AssessmentId"))

                If drSavedFound.Count = 0 Then
                    dtFound = New DataTable
                Else
                    dtFound = drSavedFound.CopyToDataTable
                End If

                ' Convert.ToInt16 accepts only ids up to 32767; a larger id throws and the whole
                ' save rolls back.
                drfound = dtgridTrials.Select("AssessmentId='" & Convert.ToInt16(dtAssessments.Rows(ibyGridAssessmentCount)("AssessmentId")) & "'")

                If drfound.Count > 0 Then

                    ht = New Hashtable
                    ht.Add("CourseId", Me.cboCourse.SelectedValue)
                    ht.Add("TermId", Me.cboTerm.SelectedValue)
                    ht.Add("PeriodicAssessmentId", Me.cboPeriodicaAssessmentGroup.SelectedValue)
                    ' Val reads the leading number of the group order text and gives 0 for text
                    ' that has none.
                    ht.Add("PeriodicOrder", Val(Me.txtGroupOrder.Text))
                    ht.Add("AssessmentId", dtAssessments.Rows(ibyGridAssessmentCount)("AssessmentId"))

                    If dtFound.Rows.Count > 0 Then
                        ' An assessment that is already stored keeps its header id and is updated
                        ' in place; otherwise getNewUnreservedId supplies a new id within the same
                        ' transaction, and that id is added to the field list before the insert.
                        coursePeriodicalId = dtFound.Rows(0)("CoursePeriodicId")
                        saveRecords("USACoursePeriodicAssessment", ht, "CoursePeriodicId=" & coursePeriodicalId, conSchool, tranObj)
                    Else
                        coursePeriodicalId = getNewUnreservedId("CoursePeriodicId", "USACoursePeriodicAssessment", conSchool, tranObj)
                        ht.Add("CoursePeriodicId", coursePeriodicalId)
                        saveRecords("USACoursePeriodicAssessment", ht, "", conSchool, tranObj)
                    End If


                    For ibyGridRowCount As Integer = 0 To drfound.Count - 1

                        ht = New Hashtable
                        ht.Add("CoursePeriodicId", coursePeriodicalId)
                        ht.Add("TrialId", drfound(ibyGridRowCount)("TrialId"))
                        ht.Add("ConvertScore", drfound(ibyGridRowCount)("ConvertScore"))

                        ' A lone trial for an assessment is always stored with function N,
                        ' whatever its row carries; with two or more trials each row's own A, B or
                        ' N is stored.
                        If drfound.Count = 1 Then
                            ht.Add("ConvertFunction", strSQL("N"))
                        Else
                            ht.Add("ConvertFunction", strSQL(drfound(ibyGridRowCount)("ConvertFunction")))
                        End If

                        If dtFound.Rows.Count > 0 Then
                            ' A detail row is matched by assessment and trial, and a match is
                            ' updated under its stored CoursePeriodicDetId. The -1 ids a pending
                            ' row carries are never written, because both ids come from dtFound or
                            ' getNewUnreservedId.
                            drDetFound = dtFound.Select("AssessmentId= " & dtAssessments.Rows(ibyGridAssessmentCount)("AssessmentId") & " AND TrialId=" & drfound(ibyGridRowCount)("TrialId"))
                        Else
                            drDetFound = Nothing
                        End If

                        If drDetFound IsNot Nothing AndAlso drDetFound.Length <> 0 Then
                            coursePeriodicalDetId = drDetFound(0)("CoursePeriodicDetId")
                            saveRecords("USACoursePeriodicAssessmentDet", ht, "CoursePeriodicDetId=" & coursePeriodicalDetId, conSchool, tranObj)
                        Else
                            coursePeriodicalDetId = getNewUnreservedId("CoursePeriodicDetId", "USACoursePeriodicAssessmentDet", conSchool, tranObj)
                            ht.Add("CoursePeriodicDetId", coursePeriodicalDetId)
                            saveRecords("USACoursePeriodicAssessmentDet", ht, "", conSchool, tranObj)
                        End If

                    Next ibyGridRowCount
                End If
            Next ibyGridAssessmentCount

            ' Deletion compares the stored rows with the grid. First, details of assessments still
            ' in the grid are removed when their trial id is not in strTrialId, which lists trials
            ' from every assessment in the grid.
            If dtsavedTrials.Rows.Count > 0 Then

                drDeleteFound = dtsavedTrials.Select("AssessmentId IN(" & strAssessmentId & ") AND TrialId NOT IN (" & strTrialId & ")")

                For i As Integer = 0 To drDeleteFound.Count - 1
                    deleteRecords("USACoursePeriodicAssessmentDet", "CoursePeriodicDetId=" & drDeleteFound(i)("CoursePeriodicDetId"), conSchool, tranObj)
                Next i


                ' Second, stored rows of assessments no longer in the grid lose their detail rows,
                ' and then the header referenced by the first such row is deleted.
                drDeleteFound = dtsavedTrials.Select("AssessmentId NOT IN(" & strAssessmentId & ")")

                If drDeleteFound.Count > 0 Then
                    For i As Integer = 0 To drDeleteFound.Count - 1
                        deleteRecords("USACoursePeriodicAssessmentDet", "CoursePeriodicDetId=" & drDeleteFound(i)("CoursePeriodicDetId"), conSchool, tranObj)
                    Next i
                    deleteRecords("USACoursePeriodicAssessment", "CoursePeriodicId=" & drDeleteFound(0)("CoursePeriodicId"), conSchool, tranObj)
                End If
            End If

        End If
    End Sub

#End Region


#Region "Delete"

    ''' <summary>
    ''' Removes stored assignments of the selected course, term and group inside transObj. The query
    ''' collects each detail id with its header id through the course's subject trials in the
    ''' selected term; for each distinct header it deletes every collected detail and then that
    ''' header, so details are gone before the header they reference.
    ''' </summary>
    Private Sub delete(ByVal transObj As OleDbTransaction)
        Dim strQry As String
        Dim dt As New DataTable
        Dim dtCourPeri As New DataTable

        strQry = "SELECT DISTINCT CoursePeriodicDetId,USACoursePeriodicAssessment.CoursePeriodicId" & vbCrLf & "        FROM ((Courses INNER JOIN (USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId) ON Courses.CourseId = USACoursePeriodicAssessment.CourseId) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf & "          WHERE Courses.CourseId =" & cboCourse.SelectedValue & " And USACoursePeriodicAssessment.PeriodicAssessmentId = " & cboPeriodicaAssessmentGroup.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue
        dt = New DataTable
        dt = getDataTable(strQry, conSchool, transObj)
        If dt.Rows.Count > 0 Then
            dtCourPeri = dt.DefaultView.ToTable(True, "CoursePeriodicId")

            For i As Integer = 0 To dtCourPeri.Rows.Count - 1
                For k As Integer = 0 To dt.Rows.Count - 1
                    deleteRecords("USACoursePeriodicAssessmentDet", "CoursePeriodicDetId=" & dt.Rows(k)("CoursePeriodicDetId"), conSchool, transObj)
                Next k
                deleteRecords("USACoursePeriodicAssessment", "CoursePeriodicId=" & dtCourPeri.Rows(i)("CoursePeriodicId"), conSchool, transObj)
            Next i

        End If
    End Sub

#End Region

#End Region

#Region "Control Listeners"

    ''' <summary>
    ''' init loads the form and permissions are applied again afterwards; any error is reported
    ''' through errorTrap after the cursor is reset.
    ''' </summary>
    Private Sub frmCoursewisePeriodicalAssessment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            init()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)


        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The ActiveControl check lets the cascade run only while the course combo has focus, so
    ''' rebinding it while another control is active does not trigger it. A new course reloads the
    ''' term, assessment and group lists, drops pending rows from dtgridTrials and blanks the grid.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboCourse" Then
                If cboCourse.SelectedValue <> Nothing Then
                    Call fillTerm()
                    Call fillAssessment()
                    Call fillPeriodicAssessment()
                    dtgridTrials.Rows.Clear()
                    uTxtClear(txtToMax, txtGroupOrder)
                    chklistAssessment.DataSource = Nothing
                    initFillGrid()

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same focus guard as the course combo. A new term reloads assessment types and groups, drops
    ''' pending rows and blanks the grid while the course stays selected.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" Then
                If cboTerm.SelectedValue <> Nothing Then
                    Call fillAssessment()
                    Call fillPeriodicAssessment()
                    dtgridTrials.Rows.Clear()
                    uTxtClear(txtToMax, txtGroupOrder)
                    chklistAssessment.DataSource = Nothing
                    initFillGrid()

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The group drives everything below it. Its PromotionBased value is read first into
    ''' considerpromotion, because fillAssessment, called next, filters on it. If the group already
    ''' has stored rows, dtgridTrials takes them, with the saved query's schema, and the stored
    ''' group order is shown; otherwise getslOrder proposes one. fillGrid then shows the stored
    ''' rows. When the combo has no value, only the grid is blanked.
    ''' </summary>
    Private Sub cboPeriodicaAssessment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPeriodicaAssessmentGroup.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboPeriodicaAssessmentGroup" Then
                If cboPeriodicaAssessmentGroup.SelectedValue <> Nothing Then
                    chklistAssessment.DataSource = Nothing
                    Dim strQuery As String
                    Dim cmd As New OleDbCommand
                    strQuery = "Select PromotionBased from USAPeriodicAssessment where PeriodicAssessmentId = " & cboPeriodicaAssessmentGroup.SelectedValue

                    cmd = New OleDbCommand(strQuery, conSchool)

                    considerpromotion = cmd.ExecuteScalar
                    fillAssessment()
                    uTxtClear(txtToMax)
                    dtgridTrials.Rows.Clear()

                    If getSavedTrials.Rows.Count > 0 Then
                        dtgridTrials = getSavedTrials()
                        txtGroupOrder.Text = dtgridTrials.Rows(0)("PeriodicOrder")
                    Else
                        getslOrder()
                    End If
                    fillGrid()
                Else
                    initFillGrid()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the trials of the new assessment type, clears the conversion inputs and reloads
    ''' dtsavedTrials. When this assessment already has stored rows, their trials are ticked and the
    ''' score and function of the first stored row are restored; with two or more ticked trials the
    ''' radios are enabled for a stored A or B, and with one they stay disabled.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAssessmentType.SelectedIndexChanged
        Dim i As Integer

        Try

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAssessmentType" Then

                If cboAssessmentType.SelectedValue <> Nothing Then
                    fillTrial()
                    gbxConvertFunction.Enabled = False
                    rbtAverage.Checked = False
                    rbtBest.Checked = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    txtToMax.Text = ""
                    strconvertfunction = ""

                    dtsavedTrials = getSavedTrials()
                    If dtsavedTrials.Rows.Count > 0 Then
                        drsavedTrials = Me.dtsavedTrials.Select("AssessmentId = " & cboAssessmentType.SelectedValue)
                        If drsavedTrials.Count > 0 Then
                            ' Each stored trial is matched against every checklist item by TrialId
                            ' text; the score and function assigned on each pass are the same
                            ' first-row values.
                            For intRow As Integer = 0 To Me.drsavedTrials.Count() - 1
                                For i = 0 To Me.chklistAssessment.Items.Count - 1
                                    If Me.chklistAssessment.Items(i)("TrialId").ToString() = drsavedTrials(intRow)("TrialId") Then
                                        Me.chklistAssessment.SetItemChecked(i, True)
                                    End If
                                Next

                                txtToMax.Text = drsavedTrials(0)("ConvertScore")
                                strconvertfunction = drsavedTrials(0)("ConvertFunction")
                                strassessmnetId = drsavedTrials(0)("AssessmentId")
                            Next

                            If chklistAssessment.CheckedItems.Count = 1 Then
                                gbxConvertFunction.Enabled = False
                                rbtAverage.Checked = False
                                rbtBest.Checked = False
                                rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            ElseIf chklistAssessment.CheckedItems.Count > 1 Then
                                If strconvertfunction = "A" Then
                                    gbxConvertFunction.Enabled = True
                                    rbtAverage.Checked = True
                                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                ElseIf strconvertfunction = "B" Then

                                    gbxConvertFunction.Enabled = True
                                    rbtBest.Checked = True
                                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)

                                Else
                                    rbtAverage.Checked = False
                                    rbtBest.Checked = False
                                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                    gbxConvertFunction.Enabled = False
                                End If

                            End If
                        End If
                    End If
                End If
                ' Picking the no-selection entry clears the score and radios; fillTrial has
                ' already emptied the checklist.
                If cboAssessmentType.SelectedValue = -99999L Then

                    uTxtClear(txtToMax)
                    txtToMax.ReadOnly = False
                    rbtAverage.Checked = False
                    rbtBest.Checked = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the score and function each time the checklist selection changes. Stored values
    ''' for this assessment come first: the first stored row's score and function are loaded. Then
    ''' the checked count decides: one trial shows the stored score, or else that trial's MaxMark,
    ''' and disables the radios; two or more show the stored score or a blank box and enable the
    ''' radios; nothing checked clears the inputs.
    ''' </summary>
    Private Sub chklistTrials_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklistAssessment.SelectedIndexChanged
        Try
            Dim savedConvertScore As String = ("")

            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "chklistAssessment" Then

                If isTrialNotChecked() = False Then
                    getTrialId()
                    convertfunction = ""
                    dtsavedTrials = getSavedTrials()
                    If dtsavedTrials.Rows.Count > 0 Then
                        drsavedTrials = Me.dtsavedTrials.Select("AssessmentId = " & cboAssessmentType.SelectedValue)

                        If drsavedTrials.Length > 0 Then
                            txtToMax.Text = drsavedTrials(0)("ConvertScore")
                            savedConvertScore = drsavedTrials(0)("ConvertScore")
                            convertfunction = drsavedTrials(0)("ConvertFunction")

                            If drsavedTrials(0)("ConvertFunction") = "A" Then
                                gbxConvertFunction.Enabled = True
                                rbtAverage.Checked = True
                                rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                                rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            ElseIf drsavedTrials(0)("ConvertFunction") = "B" Then
                                gbxConvertFunction.Enabled = True
                                rbtBest.Checked = True
                                rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                                rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            Else
                                rbtAverage.Checked = False
                                rbtBest.Checked = False
                                rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                                gbxConvertFunction.Enabled = False
                            End If
                        End If
                    End If

                    If chklistAssessment.CheckedItems.Count = 1 Then
                        If savedConvertScore <> Nothing Then
                            txtToMax.Text = savedConvertScore
                        Else
                            getCourseAssessmentTrialId()
                            getConvertMaxMarkTrial()
                        End If

                        gbxConvertFunction.Enabled = False
                        rbtAverage.Checked = False
                        rbtBest.Checked = False
                        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)

                    ElseIf chklistAssessment.CheckedItems.Count > 1 Then
                        If savedConvertScore <> Nothing Then
                            txtToMax.Text = savedConvertScore
                        Else
                            uTxtClear(txtToMax)
                        End If

                        If convertfunction = "A" Then
                            gbxConvertFunction.Enabled = True
                            rbtAverage.Checked = True
                            rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                            rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        ElseIf convertfunction = "B" Then
                            gbxConvertFunction.Enabled = True
                            rbtBest.Checked = True
                            rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                            rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        Else
                            ' Two or more trials with no stored A or B default to Average, with
                            ' the radios enabled.
                            rbtAverage.Checked = True
                            rbtBest.Checked = False
                            rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                            rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                            gbxConvertFunction.Enabled = True
                        End If
                    Else
                        uTxtClear(txtToMax)
                        gbxConvertFunction.Enabled = False
                        rbtAverage.Checked = False
                        rbtBest.Checked = False
                        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    End If

                Else
                    uTxtClear(txtToMax)
                    gbxConvertFunction.Enabled = False
                    rbtAverage.Checked = False
                    rbtBest.Checked = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Only a click while this radio has focus changes the fonts here; code that checks a radio
    ''' sets the fonts itself.
    ''' </summary>
    Private Sub rbtAverage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtAverage.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "rbtAverage" Then

                If rbtAverage.Checked Then
                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                Else
                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                End If

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub rbtBest_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtBest.CheckedChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "rbtBest" Then

                If rbtBest.Checked Then
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Bold)
                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                Else
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Add validates the inputs, merges the checked trials into dtgridTrials and the grid, then
    ''' clears the per-assessment inputs. Nothing reaches the database until Save.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim transObj As SqlTransaction
        Dim flgTrans As Boolean = False
        Try

            If isValidAdd() = True Then
                addGridview()
                addRefresh()
                Me.Cursor = Cursors.Default
            End If

        Catch ex As Exception
            If flgTrans Then transObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Cancel discards only the assessment being edited; pending grid rows and the selected course,
    ''' term and group are kept.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            Me.Cursor = Cursors.WaitCursor
            cboAssessmentType.SelectedValue = -99999
            chklistAssessment.DataSource = Nothing
            txtToMax.Text = ""
            txtToMax.ReadOnly = False
            rbtAverage.Checked = False
            rbtBest.Checked = False
            rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
            rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
            gbxConvertFunction.Enabled = False
            cboAssessmentType.Select()
            Me.Cursor = Cursors.Default



        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. dtgridTrials is rebuilt from the grid so additions and Delete-key
    ''' removals are included, then validation runs, then dtsavedTrials is reloaded just before the
    ''' transaction so the diff in save uses current database rows. flgTrans is True only between
    ''' BeginTransaction and Commit, so a failure in saveRefresh after the commit does not attempt a
    ''' rollback.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim transObj As OleDbTransaction
        Dim flgTrans As Boolean = False
        Try
            dtgridTrials = getGridTrials()
            If isValidSave() = True Then
                Me.Cursor = Cursors.WaitCursor
                dtsavedTrials = getSavedTrials()

                transObj = conSchool.BeginTransaction
                flgTrans = True
                save(transObj)

                transObj.Commit()
                flgTrans = False
                saveRefresh()
                uMsgI("Saved Successfully")

                Me.Cursor = Cursors.Default
            End If

        Catch ex As Exception
            If flgTrans Then
                transObj.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Stored rows are reloaded so validation sees the database, the user confirms, and delete runs
    ''' in one transaction. After the commit, refreshForm resets the whole form, so the course has
    ''' to be chosen again.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim transObj As OleDbTransaction
        Dim flgTrans As Boolean = False
        Try
            dtsavedTrials = getSavedTrials
            If isValidDelete() = True Then
                If uMsgBoxDelete(cnstFormCaption, "Course Wise Periodic Assessment Group") Then
                    Me.Cursor = Cursors.WaitCursor
                    transObj = conSchool.BeginTransaction
                    flgTrans = True
                    delete(transObj)
                    transObj.Commit()
                    flgTrans = False
                    refreshForm()
                    cboCourse.Focus()
                    Me.Cursor = Cursors.Default
                End If
            End If

        Catch ex As Exception
            If flgTrans Then transObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Course wise Periodic Assessment Group")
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
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Each keystroke in To Max. is passed to decimalTextBox with these arguments, which decides
    ''' what the box accepts.
    ''' </summary>
    Private Sub txtConvertedScore_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtToMax.KeyPress
        Try
            decimalTextBox(txtToMax, True, e, 2, False)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter walks the inputs in order: course, term, group, group order, assessment type, trials,
    ''' then Average or To Max., Best, To Max., Add and finally Save.
    ''' </summary>
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboPeriodicaAssessmentGroup.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPeriodicaAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboPeriodicaAssessmentGroup.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                txtGroupOrder.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtPeriodicalOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGroupOrder.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessmentType.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessmentType.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                chklistAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' 13 is Enter and 32 is Space. Enter goes to the radios when they are enabled, otherwise to To
    ''' Max. For Space, the checked count is read in KeyDown, before the key toggles the item. So 0
    ''' means the first trial is being checked, and the score comes from strconvertscore or the
    ''' trial's MaxMark; 1 clears the score.
    ''' </summary>
    Private Sub chklistTrials_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chklistAssessment.KeyDown
        Try
            If e.KeyValue = 13 Then
                If gbxConvertFunction.Enabled = True Then
                    rbtAverage.Focus()
                Else
                    txtToMax.Focus()
                End If
            ElseIf e.KeyValue = 32 Then
                If chklistAssessment.CheckedItems.Count = 0 Then
                    If strconvertscore <> Nothing Then
                        txtToMax.Text = strconvertscore
                    Else
                        ' The lookup uses the trial list left in Tag by the last getTrialId call.
                        getCourseAssessmentTrialId()
                        getConvertMaxMarkTrial()
                    End If

                    gbxConvertFunction.Enabled = False
                    rbtAverage.Checked = False
                    rbtBest.Checked = False
                    rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                    rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                ElseIf chklistAssessment.CheckedItems.Count = 1 Then
                    txtToMax.Text = ""
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbtAverage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbtAverage.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                rbtBest.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbtBest_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbtBest.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                txtToMax.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtConvertedScore_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtToMax.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnAdd.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnAdd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles btnAdd.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Paints the Assessment column so that a run of equal assessment names reads as one cell. The
    ''' cell is filled with its back colour and the right border is always drawn, while the bottom
    ''' border is drawn only when the next row differs, is empty or this is the last row; the text
    ''' goes only on the first row of a run. Example: rows UT, UT, HW show UT on row 0 and HW on row
    ''' 2, with lines under rows 1 and 2.
    ''' </summary>
    Private Sub dgvCoursePeriodicAssessment_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles dgvCoursePeriodicAssessment.CellPainting
        If e.ColumnIndex = cxAssessment AndAlso e.RowIndex <> -1 Then
            Using gridBrush As Brush = New SolidBrush(Me.dgvCoursePeriodicAssessment.GridColor), backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                Using gridLinePen As Pen = New Pen(gridBrush)
                    ' Erase the cell.
                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

                    ' Draw the bottom border and right border of the cell
                    If e.RowIndex <> dgvCoursePeriodicAssessment.Rows.Count - 1 Then
                        If dgvCoursePeriodicAssessment.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                            If e.RowIndex < dgvCoursePeriodicAssessment.Rows.Count - 1 AndAlso dgvCoursePeriodicAssessment.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                            End If
                        Else
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If
                    Else
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                    End If
                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)

                    ' Draw (Put) the text
                    If e.Value IsNot Nothing Then
                        If e.RowIndex <= 0 OrElse dgvCoursePeriodicAssessment.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                            e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                        End If
                    End If

                    ' Handled stops the default painting from drawing the text and borders again
                    ' over this.
                    e.Handled = True
                End Using
            End Using
        End If
    End Sub
    Private Sub dgvCoursePeriodicAssessment_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        If e.ColumnIndex <> cxAssessment Then
            With dgvCoursePeriodicAssessment
                If e.RowIndex Mod 2 = 0 Then
                    e.CellStyle.BackColor = Color.White
                Else
                    e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
                End If

            End With

        End If
    End Sub
    ''' <summary>
    ''' Delete removes from dtgridTrials the rows whose CoursePeriodicDetId equals the current
    ''' row's, resets the assessment inputs and redraws the grid from the table without padding.
    ''' Nothing is deleted in the database here: the stored row goes only when Save rebuilds
    ''' dtgridTrials from the grid and save removes the rows the grid no longer holds. Rows without
    ''' a detail id, such as padding rows, are ignored.
    ''' </summary>
    Private Sub dgvCoursePeriodicAssessment_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvCoursePeriodicAssessment.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                If dtgridTrials.Rows.Count > 0 Then
                    If dgvCoursePeriodicAssessment.CurrentRow.Cells(cxCoursePeriodicDetId).Value <> Nothing Then
                        coursePeriodicalDetId = dgvCoursePeriodicAssessment.CurrentRow.Cells(cxCoursePeriodicDetId).Value
                        coursePeriodicalId = dgvCoursePeriodicAssessment.CurrentRow.Cells(cxCoursePeriodicId).Value

                        Dim drgridTrials() As DataRow
                        drgridTrials = dtgridTrials.Select("CoursePeriodicDetId=" & coursePeriodicalDetId)
                        For i As Integer = 0 To drgridTrials.Count - 1
                            dtgridTrials.Rows.Remove(drgridTrials(i))
                        Next i

                        cboAssessmentType.SelectedValue = -99999
                        chklistAssessment.DataSource = Nothing
                        uTxtClear(txtToMax)
                        rbtAverage.Checked = False
                        rbtBest.Checked = False
                        rbtBest.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        rbtAverage.Font = New Font("Microsoft Sans Serif", 9.25, FontStyle.Regular)
                        gbxConvertFunction.Enabled = False

                        dgvCoursePeriodicAssessment.Rows.Clear()
                        For i As Integer = 0 To dtgridTrials.Rows.Count - 1
                            dgvCoursePeriodicAssessment.Rows.Add()
                            dgvCoursePeriodicAssessment.Rows(i).Cells(cxAssessmentId).Value = dtgridTrials.Rows(i)("AssessmentId")
                            dgvCoursePeriodicAssessment.Rows(i).Cells(cxAssessment).Value = dtgridTrials.Rows(i)("AssessmentShort")
                            dgvCoursePeriodicAssessment.Rows(i).Cells(cxTrialId).Value = dtgridTrials.Rows(i)("TrialId")
                            dgvCoursePeriodicAssessment.Rows(i).Cells(cxTrial).Value = dtgridTrials.Rows(i)("TrialName")
                            dgvCoursePeriodicAssessment.Rows(i).Cells(cxConvertScore).Value = dtgridTrials.Rows(i)("ConvertScore")

                            If dtgridTrials.Rows(i)("ConvertFunction") = "A" Then
                                dgvCoursePeriodicAssessment.Rows(i).Cells(cxConvertFunction).Value = "Average"
                            ElseIf dtgridTrials.Rows(i)("ConvertFunction") = "B" Then
                                dgvCoursePeriodicAssessment.Rows(i).Cells(cxConvertFunction).Value = "Best"
                            Else
                                dgvCoursePeriodicAssessment.Rows(i).Cells(cxConvertFunction).Value = "None"
                            End If

                            dgvCoursePeriodicAssessment.Rows(i).Cells(cxCoursePeriodicId).Value = dtgridTrials.Rows(i)("CoursePeriodicId")
                            dgvCoursePeriodicAssessment.Rows(i).Cells(cxCoursePeriodicDetId).Value = dtgridTrials.Rows(i)("CoursePeriodicDetId")

                            dgvRowIndex += 1

                        Next i
                    End If
                End If

            ElseIf e.KeyCode = Keys.Enter Then
                ' Enter in the grid moves focus to Save.
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Course Wise Periodic Assessment")
        End Try
    End Sub

#End Region

End Class
