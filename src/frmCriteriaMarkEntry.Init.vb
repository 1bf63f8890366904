' Fills the cascading filter combos and the mark grid for criteria mark entry, reading lookup data
' over the OleDb connection conSchool. The chain runs Course, then Division and Part, Subject,
' Option subject, Assessment, Term, Trial and Tool, plus two staff lists. Each fill reads the
' SelectedValue of the combo before it. When that value is -99999, it loads an empty list by
' querying with WHERE 1=2. The methods share form-level state: courseSubjectTrialId,
' courseSubjectToolId, the dt table and the entry ids reset by initSet. existAssessmentId and
' existTerm keep the current assessment, term and trial when they still match a configured trial
' for the newly chosen subject, and otherwise refill the combos from the first level that no
' longer matches.
Imports System.Data.OleDb
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Runs the one-time form setup before refreshForm, which does the full reset of combos, grid
    ''' and flags.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    Private Sub refreshForm()
        ' Combos are refilled before anything else so the defaults below act on freshly loaded
        ' lists. cboCourse then takes focus as the start of the filter chain.
        initCombo()
        dtpDate.Value = gTranDate
        uTxtClear(txtMaxMark)
        initSet()
        initGrid()
        cboCourse.Select()
        ' The checkbox is ticked only when the stored setting for this form equals 1. Any other
        ' returned value leaves it unticked.
        If getFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", conReg, Nothing) = 1 Then
            chkAvoidStudents.Checked = True
        Else
            chkAvoidStudents.Checked = False
        End If
        ' Save and Delete depend on the user's permission for this form's caption. They are set
        ' last, so a reset never leaves them enabled without a check.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub


    ''' <summary>
    ''' The value -1 marks that no entry, entered-by record or trial is resolved yet. fillTool
    ''' relies on courseSubjectTrialId being -1 to show an empty tool list.
    ''' </summary>
    Private Sub initSet()
        flagDelete = 0
        initGrid()
        trialEntryId = -1
        trialEntryById = -1
        courseSubjectTrialId = -1
        valueChanged = False
        userPowerLock = String.Empty
    End Sub

    ''' <summary>
    ''' The order matters because each fill reads the SelectedValue of a combo filled earlier in
    ''' this list. Moving a call would filter it by a stale or placeholder selection.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillPart()
        fillSubject()
        fillOptionSubject()
        fillAssessment()
        fillTerm()
        fillTrial()
        fillTool()
        fillTeacher()
    End Sub


    Private Sub fillCourse()
        '1-DESCRIPTION
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ' Courses are listed in ascending CourseOrder.
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        '1-DESCRIPTION
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ' -99999 is the extra entry the combo holds besides real rows. In that case the WHERE 1=2
        ' source returns no rows, so no real division can be picked without a course.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillPart()
        'Description
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        Dim strRef As String = String.Empty
        Dim cmd As New OleDbCommand
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            cboPart.Enabled = True
        Else
            ' The combo's value is CoursePartId, not PartId. fillSubject filters subjects by that
            ' column.
            ucboFillBySort("CoursePartId", "PartName", " USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
            ' Example: a course with one configured part gives the extra entry plus that part, so
            ' Count is 2. The only part is then selected automatically and the combo is locked.
            If cboPart.Items.Count = 2 Then
                'Here two values are participated because of the all value
                strRef = "SELECT CoursePartId FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE CourseID=?"
                cmd = New OleDbCommand(strRef, conSchool)
                cmd.Parameters.AddWithValue("@CourseID", cboCourse.SelectedValue)
                ' OleDb binds the ? placeholder by position, so the parameter name is not matched.
                ' ExecuteScalar returns the CoursePartId of the first row, which here is the
                ' course's single part.
                cboPart.SelectedValue = cmd.ExecuteScalar
                cboPart.Enabled = False
            Else
                cboPart.Enabled = True
            End If
        End If
    End Sub

    Private Sub fillSubject()
        '1-DESCRIPTION
        cboSubject.DataSource = Nothing
        ' Without a real part selected, the subject list is left empty.
        If cboPart.SelectedValue = -99999L Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Only subjects that have at least one full chain of assessment, trial, tool and tool
            ' criteria appear here. A subject with no criteria configured cannot be chosen for
            ' entry.
            ucboFillBySort("CourseSubjectId", "SubjectName", " USACourseSubject INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE CoursePartId=" & cboPart.SelectedValue _
                                                                   & " And CourseSubjectId IN (SELECT DISTINCT USACourseSubjectAssessment.CourseSubjectId" & vbCrLf _
                                                                   & "FROM ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId)", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillOptionSubject()
        cboOption.DataSource = Nothing

        ' Without a real subject there is nothing to choose an option from. The combo is emptied
        ' and disabled, and the mandatory marker is hidden.
        If cboSubject.SelectedValue = -99999L Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            cboOption.Enabled = False
            lblOptionMandatory.Visible = False
            Exit Sub
        End If

        'ONCE SUBJECT SELECTED CHECK WHETHER IT IS AN OPTION SUBJECT
        'IF THE RECORD EXIST THEN THATS MEANS STAFF HANDLES AN OPTION SUBJECT AND THEN ENABLE THE COMBOBOX
        'ELSE NEED TO BE DISABLED.

        If isExistingRecord("USASubjectMaster", " USASubjectMaster.SubjectStatus='O' AND SubjectId=(SELECT SubjectId FROM USACourseSubject WHERE CourseSubjectId=" & cboSubject.SelectedValue & ")", Nothing) = True Then
            ' Lists each distinct subject that students hold as an option under the selected
            ' course subject. Marking the label visible tells the user a choice is required.
            ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USAStudentOptions INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId WHERE USAStudentOptions.CourseSubjectId=" & cboSubject.SelectedValue, cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            cboOption.Enabled = True
            lblOptionMandatory.Visible = True
            Exit Sub
        End If
        ' The subject is not an option subject, so the option combo stays empty and disabled.
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        cboOption.Enabled = False
        lblOptionMandatory.Visible = False
    End Sub

    Private Sub fillAssessment()
        '1-SHORT DESCRIPTION
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        If cboSubject.SelectedValue = -99999L Then
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ' The value is CourseSubjectAssessmentId. fillTerm, fillTrial, getCourseSubjectTrialId and
        ' the DataTable filters in existAssessmentId all match on it.
        ucboFillBySort("CourseSubjectAssessmentId", "AssessmentShort", " USACourseSubjectAssessment INNER JOIN USAAssessmentMaster ON USACourseSubjectAssessment.AssessmentId = USAAssessmentMaster.AssessmentId WHERE CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboAssessment.SelectedValue = -99999L Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ' Only terms that have a trial defined for the selected assessment are offered, in
        ' TermOrder.
        ucboFillBySort("DISTINCT TermId", "TermName", "USATermMaster WHERE TermId IN (SELECT TermId FROM USACourseSubjectTrial WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & ")", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
    End Sub

    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        If cboTerm.SelectedValue = -99999L Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ' Trials are narrowed by both the selected assessment and the selected term.
        ucboFillBySort("DISTINCT TrialId", "TrialName", "USATrialMaster WHERE TrialId IN (SELECT TrialId FROM USACourseSubjectTrial WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub


    Private Sub fillTool()
        Dim strRef As String
        ' courseSubjectTrialId is refreshed from the current assessment, term and trial first. The
        ' check below can then detect a combination that has no configured trial row.
        getCourseSubjectTrialId(Nothing)
        cboTool.DataSource = Nothing
        cboTool.Items.Clear()
        If cboTrial.SelectedValue = -99999L Or courseSubjectTrialId = -1 Then
            ucboFillBySort("ToolId", "ToolName", "USAToolMaster WHERE 1=2", cboTool, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If

        ' Lists the tools linked to the resolved trial, ordered by ToolOrder. The combo value is
        ' ToolId, which getCourseSubjectToolId maps back to the trial-tool link id.
        strRef = "USAToolMaster INNER JOIN USACourseSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId WHERE (((USACourseSubjectTrialTool.CourseSubjectTrialId)=" _
            & courseSubjectTrialId & "))"
        ucboFillBySort("USACourseSubjectTrialTool.ToolId", "ToolName", strRef, cboTool, conSchool, True, False, False, False, False, "2", "Asc", "ToolOrder", Nothing)
    End Sub

    Private Sub fillTeacher()
        cboTeacher.DataSource = Nothing
        cboTeacher.Items.Clear()
        ' Both the teacher and the checked-by combos are loaded from the same list of teaching
        ' staff.
        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboTeacher, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        cboCheckedBy.DataSource = Nothing
        cboCheckedBy.Items.Clear()
        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboCheckedBy, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub

    Private Sub initGrid()
        ' Column indexes follow this array: 0 is the entry-detail id, 1 the class number, 2 the
        ' admission number and 3 the name. dgFields gives width values in the same order.
        Dim dtFields() As String = {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name"}
        Dim dgFields() As Double = {0, 1, 0, 9}
        ' Rows and columns are cleared first so the grid is rebuilt from scratch each time it is
        ' reset.
        dgvCriteriaMarkEntry.Rows.Clear()
        dgvCriteriaMarkEntry.Columns.Clear()

        uDgdfillHeader(dgvCriteriaMarkEntry, dtFields)
        uDgdSetColumnWidthAuto(dgvCriteriaMarkEntry, dgFields)
        udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleLeft, 1, 3)
        udgdColumnAlign(dgvCriteriaMarkEntry, DataGridViewContentAlignment.MiddleCenter, 2)
        udgdColumnNotSortable(dgvCriteriaMarkEntry, 0, 1, 3, 2)

        With dgvCriteriaMarkEntry
            .RowHeadersVisible = False

            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            ' The three student identity columns are read-only, so only columns added later can be
            ' edited.
            .Columns(cxClassNo).ReadOnly = True
            .Columns(cxAdmissionNo).ReadOnly = True
            .Columns(cxName).ReadOnly = True

            'ROW HEADER SIZE ADJUST
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .ColumnHeadersHeight = 18

            initGridColor()
        End With
    End Sub

    Private Sub initGridColor()
        With dgvCriteriaMarkEntry
            ' Adds 25 blank rows and stripes them by index. Even rows are white and odd rows are
            ' tinted, so row 0 is white and row 1 is tinted.
            .Rows.Add(25)
            For i As Integer = 0 To .Rows.Count - 1
                If i Mod 2 = 0 Then
                    .Rows(i).DefaultCellStyle.BackColor = Color.White
                Else
                    .Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(234, 239, 238)
                End If
            Next
            ' Clears the selection and current cell so no cell looks active on a freshly reset
            ' grid.
            .ClearSelection()
            .CurrentCell = Nothing
        End With
    End Sub


    Private Sub getCourseSubjectTrialId(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim strRef As String

        ' The trial row is identified by the three selected values of assessment, term and trial.
        strRef = "SELECT USACourseSubjectTrial.CourseSubjectTrialId From USACourseSubjectTrial Where " _
            & " USACourseSubjectTrial.CourseSubjectAssessmentId =" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId =" _
            & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue

        ' Passing a transaction lets the lookup run inside an ongoing save. Without one, it reads
        ' on the plain connection.
        If transObj Is Nothing Then
            dt = getDataTable(strRef, conSchool, Nothing)
        Else
            dt = getDataTable(strRef, conSchool, transObj)
        End If

        ' The first matching row's id is used. With no match the id becomes -1, which fillTool
        ' treats as an empty tool list.
        If dt.Rows.Count > 0 Then
            courseSubjectTrialId = dt.Rows(0)("CourseSubjectTrialId")

        Else
            courseSubjectTrialId = -1
        End If

    End Sub

    Private Sub getCourseSubjectToolId(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim strRef As String
        ' Re-resolves the trial id first, in the same transaction, so the tool link is looked up
        ' for the current assessment, term and trial.
        getCourseSubjectTrialId(transObj)
        strRef = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId FROM USACourseSubjectTrialTool " & _
                   " WHERE(((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And ((USACourseSubjectTrialTool.ToolId) =" & cboTool.SelectedValue & "))"

        If transObj Is Nothing Then
            dt = getDataTable(strRef, conSchool, Nothing)
        Else
            dt = getDataTable(strRef, conSchool, transObj)
        End If

        ' courseSubjectToolId holds the link between the resolved trial and the selected tool, or
        ' -1 when that tool is not linked.
        If dt.Rows.Count > 0 Then
            courseSubjectToolId = dt.Rows(0)("CourseSubjectTrialToolId")

        Else
            courseSubjectToolId = -1
        End If
    End Sub


    Private Function getSubjectDetails() As DataTable
        Dim strRef, CSid As String
        CSid = String.Empty
        ' Builds a comma list of every real CourseSubjectId in the subject combo and skips the
        ' -99999 entry. Example: items -99999, 12 and 15 give "12,15" after the trailing comma is
        ' trimmed.
        For i As Integer = 0 To cboSubject.Items.Count - 1
            If cboSubject.Items(i)(0) <> -99999L Then
                CSid = CSid & cboSubject.Items(i)(0) & ","
            End If
        Next
        CSid = CSid.TrimEnd(","c)
        ' Returns every assessment, term, trial and tool row for those subjects in one table. The
        ' callers then filter it in memory with DataTable.Select rather than querying again. The
        ' result also replaces the shared dt.
        strRef = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.MaxMark,USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACourseSubjectTrialTool.ToolId FROM " & _
                 "(USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId WHERE (((USACourseSubjectAssessment.CourseSubjectId) In (" & CSid & ")))"
        dt = getDataTable(strRef, conSchool, Nothing)
        Return dt
    End Function
    Private Sub existAssessmentId()
        Dim dtTemp As DataTable = New DataTable()
        ' The check for more than one item means at least one real subject exists. Without it,
        ' CSid would be empty and the IN list would be blank.
        If cboSubject.Items.Count > 1 Then
            dtTemp = getSubjectDetails()
            If dtTemp.Rows.Count > 0 Then
                ' Finds the AssessmentId behind the currently selected CourseSubjectAssessmentId
                ' so the same assessment type can be looked up under the new subject.
                Dim dr() As DataRow = dtTemp.Select("CourseSubjectAssessmentId=" & cboAssessment.SelectedValue)
                If dr.Count > 0 Then
                    ' Example: selected row 40 has AssessmentId 3, and the new subject has row 52
                    ' with AssessmentId 3. The assessment list is refilled and 52 is selected.
                    Dim dr1() As DataRow = dtTemp.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND AssessmentId=" & dr(0)("AssessmentId"))
                    If dr1.Count > 0 Then
                        fillAssessment()
                        cboAssessment.SelectedValue = dr1(0)("CourseSubjectAssessmentId")
                        ' Next checks whether the current term still has a trial under the
                        ' carried-over assessment. Each deeper check uses the selections confirmed
                        ' above it.
                        Dim dr11() As DataRow = dtTemp.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & dr1(0)("CourseSubjectAssessmentId") & " AND TermId=" & cboTerm.SelectedValue)
                        If dr11.Count > 0 Then
                            Dim dr2() As DataRow = dtTemp.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & dr1(0)("CourseSubjectAssessmentId") & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue)
                            If dr2.Count > 0 Then
                                ' Assessment, term and trial all remain valid, so only the trial
                                ' id, the maximum mark and the tool list are refreshed.
                                getCourseSubjectTrialId(Nothing)
                                getMaxMark()
                                fillTool()
                            Else
                                ' The term still fits but the trial does not, so trials and tools
                                ' are reloaded.
                                fillTrial()
                                fillTool()
                            End If

                        Else
                            fillTerm()
                            fillTrial()
                            fillTool()
                        End If

                    Else
                        ' The new subject has no assessment of the same type, so the whole chain
                        ' from assessment down is reloaded.
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        fillTool()
                    End If

                Else
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    fillTool()
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Works like existAssessmentId but keeps the selected assessment as it is. It checks the term
    ''' and then the trial against the current subject and assessment, and refills from the first
    ''' level that fails to match.
    ''' </summary>
    Private Sub existTerm()
        Dim dtTemp As DataTable = New DataTable()
        If cboSubject.Items.Count > 1 Then
            dtTemp = getSubjectDetails()
            If dtTemp.Rows.Count > 0 Then
                Dim dr() As DataRow = dtTemp.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue)
                If dr.Count > 0 Then
                    Dim dr1() As DataRow = dtTemp.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue)
                    If dr1.Count > 0 Then
                        getCourseSubjectTrialId(Nothing)
                        getMaxMark()
                        fillTool()
                    Else
                        fillTrial()
                        fillTool()
                    End If
                Else
                    fillTerm()
                    fillTrial()
                    fillTool()
                End If
            Else
                fillTerm()
                fillTrial()
                fillTool()
            End If

        End If
    End Sub

End Class
