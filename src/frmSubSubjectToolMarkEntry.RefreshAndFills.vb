' Resets and repopulates the tool-mark entry form. refreshForm clears the entry state, rebuilds
' the grid and fills every selection combo. The combos form a chain where each list is queried
' from the value chosen above it: course leads to division and part, then subject, sub-subject,
' assessment, term and trial, while teachers are filled on their own. The fill methods read the
' parent combo's SelectedValue directly, so they must run top to bottom. The exist methods compare
' the current choices against the table from getSubjectDetails after an upstream change. They keep
' the levels that still match, refill the first level that does not along with those below it, and
' call getMaxMark only when the whole chain matches.
Imports System.Data.OleDb

Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Full reset: refills every combo from the database, takes the date from gTranDate, empties
    ''' the max-mark box and the grid, then focuses the course combo. The checkbox is checked only
    ''' when the stored form setting equals exactly 1; Save and Delete follow the user's rights for
    ''' this form caption.
    ''' </summary>
    Private Sub refreshForm()
        Call initCombo()
        dtpDate.Value = CDate(gTranDate)
        uTxtClear(txtMaxMark)
        Call initSet()

        Call cboCourse.Select()

        If mdlGeneral.getFormSettings(Name, "AVOID_TERMINATE_STUDENTS", conReg, Nothing) = 1 Then
            chkAvoidStudents.Checked = True
        Else
            chkAvoidStudents.Checked = False
        End If

        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' Returns the entry state to its starting values: the delete flag goes to 0, the grid is
    ''' rebuilt empty, each of the three record ids goes to -1, the change flag goes to False and
    ''' the power lock to an empty string.
    ''' </summary>
    Private Sub initSet()
        flagDelete = 0
        Call initGrid()
        SubSubjectTrialEntryId = -1
        SubSubjectTrialEntryById = -1
        CourseSubSubjectTrialId = -1


        valueChanged = False
        userPowerLock = String.Empty
    End Sub

    Private Sub initGrid()

        ' Set property settings for appearance of the DataGridView.
        With dgvSubSubjectToolMarkEntry
            .Rows.Clear()
            .Columns.Clear()

            ' Column positions are fixed here: 0 detail id, 1 class no., 2 admission no., 3 name,
            ' 4 attendance; the index arrays in the calls below refer to these positions.
            uDgdfillHeader(dgvSubSubjectToolMarkEntry, {"SubSubjectTrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance"})
            ' Width weights are given per column, with 0 for the detail id and admission number
            ' columns.
            uDgdSetColumnWidthAuto(dgvSubSubjectToolMarkEntry, {0, 1, 0, 9, 2})

            udgdColumnAlign(dgvSubSubjectToolMarkEntry, DataGridViewContentAlignment.MiddleLeft, {2, 3})
            udgdColumnAlign(dgvSubSubjectToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, {1, 4})
            udgdColumnNotSortable(dgvSubSubjectToolMarkEntry, {0, 2, 3, 1, 4})
            udgdSetColumnBold(dgvSubSubjectToolMarkEntry, "Microsoft Sans Serif", 9.75D, {4})

            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect

            ' Student details and attendance are locked against editing.
            .Columns(cxClassNo).ReadOnly = True
            .Columns(cxAdmissionNo).ReadOnly = True
            .Columns(cxName).ReadOnly = True
            .Columns(cxAttendance).ReadOnly = True

            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .ColumnHeadersHeight = 18
        End With

        ' Runs after the columns exist, because it adds rows to them.
        Call initGridColor()
    End Sub

    Private Sub initGridColor()
        With dgvSubSubjectToolMarkEntry
            ' The grid starts with cnstGridMinRows blank rows; even-index rows are white and odd
            ' ones tinted, so row 0 is white and row 1 tinted.
            .Rows.Add(cnstGridMinRows)

            For i As Integer = 0 To .Rows.Count - 1 Step 1
                If i Mod 2 = 0 Then
                    .Rows(i).DefaultCellStyle.BackColor = Color.White
                Else
                    .Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(234, 239, 238)
                End If
            Next

            ' Clearing the selection and the current cell leaves no cell highlighted after the
            ' rebuild.
            .ClearSelection()
            .CurrentCell = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Keep this order: each fill below reads the SelectedValue of a combo filled just before it,
    ''' so reordering would query with a stale parent value. fillTeacher depends on none of them.
    ''' </summary>
    Private Sub initCombo()
        Call fillCourse()
        Call fillDivision()
        Call fillPart()
        Call fillSubject()
        Call fillSubSubject()
        Call fillAssessment()
        Call fillTerm()
        Call fillTrial()
        Call fillTeacher()
    End Sub

    ''' <summary>
    ''' Root of the chain; courses are sorted by CourseOrder.
    ''' </summary>
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()

        Call ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()

        ' When the course's selected value is -99999, the WHERE 1=2 clause matches no rows, so no
        ' divisions are loaded; otherwise divisions of the chosen course are loaded in SlOrder.
        If cboCourse.SelectedValue = -99999 Then
            Call ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            Call ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()

        Dim strSQL As String = String.Empty
        Dim cmdTemp As New OleDbCommand

        If cboCourse.SelectedValue = -99999 Then
            Call ucboFillBySort("PartId", "Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Only course parts of the selected course that link to part gcnstPart1Id are offered,
            ' in PartOrder.
            Call ucboFillBySort("CoursePartId", "PartName", " USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE USAPartMaster.PartId=" & gcnstPart1Id & " And CourseID=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)

            ' When the filled list has exactly two entries, the same join is run as a scalar query
            ' and its first CoursePartId becomes the selection. The part is then picked without
            ' user action, and fillSubject, which runs next, sees it.
            If cboPart.Items.Count = 2 Then
                strSQL = "SELECT CoursePartId FROM USACoursePart INNER JOIN USAPartMaster ON USACoursePart.PartId = USAPartMaster.PartId WHERE USAPartMaster.PartId=" & gcnstPart1Id & " And CourseID=" & cboCourse.SelectedValue

                cmdTemp = New OleDbCommand(strSQL, conSchool)
                cboPart.SelectedValue = cmdTemp.ExecuteScalar
            End If
        End If
    End Sub

    Private Sub fillSubject()
        cboSubject.DataSource = Nothing

        ' Same -99999 rule as the other fills: WHERE 1=2 loads no subjects.
        If cboPart.SelectedValue = -99999 Then
            Call ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Subjects of the selected course part appear only if at least one assessment leads
            ' through a trial and a sub-subject trial to a tool. The inner joins in the IN
            ' subquery drop any subject missing a link in that chain.
            Call ucboFillBySort("CourseSubjectId", "SubjectName", " USACourseSubject INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE CoursePartId=" & cboPart.SelectedValue _
                                & " And CourseSubjectId IN (SELECT USACourseSubjectAssessment.CourseSubjectId
                            FROM ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId)", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillSubSubject()
        cboSubSubject.DataSource = Nothing

        If cboSubject.SelectedValue = -99999 Then
            Call ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' DISTINCT is needed because one sub-subject can appear under several trials and tools
            ' of the chosen course subject. The inner join to the tool table keeps only
            ' sub-subjects that have tools, ordered by SubSubjectOrder.
            Call ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", " (USACourseSubjectAssessment INNER JOIN (USASubjectMaster RIGHT JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId 
            WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & "))", cboSubSubject, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubSubjectTrial.SubSubjectOrder", Nothing)
        End If
    End Sub


    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()

        If cboSubSubject.SelectedValue = -99999 Then
            Call ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubSubject.SelectedValue <> -99999 Then
            ' Values are CourseSubjectAssessmentIds, not AssessmentIds. They are limited to the
            ' selected course subject and to trials that carry the selected sub-subject with
            ' tools.
            Call ucboFillBySort("distinct USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", " ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId
                            WHERE (((USACourseSubjectAssessment.[CourseSubjectId])=" & cboSubject.SelectedValue _
                               & ")) AND (USACourseSubSubjectTrial.SubjectId=" & cboSubSubject.SelectedValue _
                               & ")", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        If cboAssessment.SelectedValue = -99999 Then
            Call ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' A term is listed when it has a trial under the selected assessment (the IN subquery)
            ' and a trial carrying a sub-subject trial for the selected sub-subject (the join).
            ' These need not be the same trial row. Terms come in TermOrder.
            Call ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "(USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId WHERE (((USATermMaster.[TermId]) In (SELECT TermId FROM USACourseSubjectTrial WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & ")) AND (USACourseSubSubjectTrial.SubjectId=" & cboSubSubject.SelectedValue & "))",
                                cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        End If
    End Sub

    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()

        If cboTerm.SelectedValue = -99999 Then
            Call ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Here a single trial row must match the assessment, sub-subject and term together,
            ' and have at least one tool.
            Call ucboFillBySort("DISTINCT TrialId", "TrialName", "USATrialMaster WHERE TrialId IN (SELECT USACourseSubjectTrial.TrialId FROM (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId 
                                                             WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND ((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & " ) AND TermId=" & cboTerm.SelectedValue & " )", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillTeacher()
        cboTeacher.DataSource = Nothing
        cboTeacher.Items.Clear()
        ' Teacher and checked-by come from the same teaching-staff query (TeachingStaff<>0) and
        ' are filled separately, so each combo holds its own list.
        Call ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboTeacher, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        cboCheckedBy.DataSource = Nothing
        cboCheckedBy.Items.Clear()
        Call ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboCheckedBy, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub

    ''' <summary>
    ''' Does nothing unless the subject list has more than one entry and the details table has rows.
    ''' It takes the AssessmentId behind the selected CourseSubjectAssessmentId and looks for a row
    ''' with the same course subject, assessment and sub-subject. Each deeper level (term, then
    ''' trial) that still matches is kept; the first that fails is refilled with everything below
    ''' it, and the max mark is cleared.
    ''' </summary>
    Private Sub existAssessmentId()
        Dim dt As New DataTable
        Dim dr1(), dr2() As DataRow

        If cboSubject.Items.Count > 1 Then
            dt = getSubjectDetails()

            If dt.Rows.Count > 0 Then
                ' dr1 only maps the selected CourseSubjectAssessmentId to its AssessmentId; the
                ' first matching row is used.
                dr1 = dt.Select("CourseSubjectAssessmentId=" & cboAssessment.SelectedValue)

                If dr1.Count > 0 Then
                    dr2 = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And AssessmentId=" & dr1(0)("AssessmentId") & " And SubjectId=" & cboSubSubject.SelectedValue)

                    If dr2.Count > 0 Then
                        ' Refilling resets the assessment list, so the matched
                        ' CourseSubjectAssessmentId is set back as the selection. The term and
                        ' trial checks below use that id from dr2 rather than the combo.
                        fillAssessment()
                        cboAssessment.SelectedValue = dr2(0)("CourseSubjectAssessmentId")

                        ' Example: if the selected term has a row for this assessment and
                        ' sub-subject but the selected trial does not, only the trial list is
                        ' refilled and the max mark cleared, while the term stays selected.
                        If dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & dr2(0)("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                            If dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & dr2(0)("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                                ' getMaxMark runs only when course subject, assessment, term,
                                ' trial and sub-subject all match in one row.
                                getMaxMark()
                            Else
                                fillTrial()
                                uTxtClear(txtMaxMark)
                            End If
                        Else
                            fillTerm()
                            fillTrial()
                            uTxtClear(txtMaxMark)
                        End If
                    Else
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    ' The selected assessment is not in the table, so assessment, term and trial
                    ' are all refilled.
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same checks as existAssessmentId, except when no row matches the course subject, assessment
    ''' and sub-subject. In that case the sub-subject list is refilled too, before assessment, term
    ''' and trial.
    ''' </summary>
    Private Sub existSubSubject()
        Dim dt As New DataTable
        Dim dr1(), dr2() As DataRow

        If cboSubject.Items.Count > 1 Then
            dt = getSubjectDetails()

            If dt.Rows.Count > 0 Then
                dr1 = dt.Select("CourseSubjectAssessmentId=" & cboAssessment.SelectedValue)

                If dr1.Count > 0 Then
                    dr2 = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And AssessmentId=" & dr1(0)("AssessmentId") & " And SubjectId=" & cboSubSubject.SelectedValue)

                    If dr2.Count > 0 Then
                        fillAssessment()
                        cboAssessment.SelectedValue = dr2(0)("CourseSubjectAssessmentId")

                        If dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & dr2(0)("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                            If dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & dr2(0)("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                                getMaxMark()
                            Else
                                fillTrial()
                                uTxtClear(txtMaxMark)
                            End If
                        Else
                            fillTerm()
                            fillTrial()
                            uTxtClear(txtMaxMark)
                        End If
                    Else
                        ' The sub-subject is refilled first so that fillAssessment and the fills
                        ' after it query from the sub-subject list's new selection.
                        fillSubSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    fillSubSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks only the term and trial levels, using the assessment combo's current value directly.
    ''' Unlike the other two checks, an empty details table also refills term and trial and clears
    ''' the max mark.
    ''' </summary>
    Private Sub existTerm()
        Dim dt As New DataTable
        Dim dr() As DataRow

        If cboSubject.Items.Count > 1 Then
            dt = getSubjectDetails()

            If dt.Rows.Count > 0 Then
                dr = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue)

                If dr.Count > 0 Then
                    ' The term is still valid, so it is kept and the trial is tested; a missing
                    ' trial row refills only the trial list.
                    If dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                        getMaxMark()
                    Else
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            Else
                fillTerm()
                fillTrial()
                uTxtClear(txtMaxMark)
            End If
        End If
    End Sub
End Class
