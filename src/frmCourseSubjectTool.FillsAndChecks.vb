' Fills the cascading assessment, term and trial combo boxes of the course-subject tool screen,
' resolves the trial record ids and maximum marks for the chosen combination, checks the selection
' before it is viewed, and prepares the editable tool grid. The methods share form-level fields
' (dt, strQry, courseSubTrialId and the three per-term ids, totTrialMaxMark, existTool) and
' cboTerm.Tag, so call order matters. fillTerm and then getTermId must run before fillTrial,
' because fillTrial reads the term list from cboTerm.Tag. getCourseSubToolData refreshes the trial
' id itself before querying tools. initItemGrid builds the rows and then styles them through
' updateGridStatus, which ends with firstRowStyle.
Partial Public Class frmCourseSubjectTool
    Inherits System.Windows.Forms.Form
    Implements IObserver

    Private Sub fillAssessment()
        ' Unbinding first means the old assessment list does not stay in the combo while the new
        ' one is loaded.
        cboAssessment.DataSource = Nothing
        If cboSubject.SelectedValue = -99999 Then
            ' The WHERE 1=2 clause returns no rows, so the combo is rebound to the same two
            ' columns but with no assessments.
            ucboFillBySort("USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' The selected subject id is concatenated straight into the WHERE clause, so only
            ' assessments linked to that course subject are listed.
            ucboFillBySort("USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", "USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE  USACourseSubjectAssessment.CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        If cboAssessment.SelectedValue = -99999 Then
            ' DISTINCT is needed because a term can appear in several trial rows of the same
            ' assessment.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", " USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' The filtered call passes a different set of boolean flags from the empty-list call
            ' above (True first, False third).
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", " USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue, cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        ' Only for the part equal to gcnstPart1 does a -99999 assessment rebind an empty list; for
        ' other parts that case leaves cboTrial with no DataSource at all after the reset above.
        If cboPart.Text = gcnstPart1 Then
            If cboAssessment.SelectedValue = -99999 Then
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            ElseIf cboAssessment.SelectedValue <> -99999 Then
                ' cboTerm.Tag must already hold a comma list from getTermId; a Tag of "4,7" yields
                ' TermId IN(4,7), and the default -1 yields IN(-1), which lists trials only if a
                ' term has that id.
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", " USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId IN(" & cboTerm.Tag & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            End If
        Else
            If cboAssessment.SelectedValue <> -99999 Then
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", " USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId IN(" & cboTerm.Tag & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            End If
        End If
    End Sub
    Private Sub getTermId()
        ' Tag starts at -1 so fillTrial always has something to put inside IN(...).
        cboTerm.Tag = -1L
        ' With one item or fewer there is nothing past index 0 to collect, so the -1 default
        ' stands.
        If cboTerm.Items.Count > 1 Then
            If cboTerm.SelectedValue = -9999 Then
                Dim dtr As DataRowView
                ' The loop starts at index 1, so the item at index 0 never joins the list; with
                ' Ids 4 and 7 at indexes 1 and 2 the Tag ends as "4,7".
                For i As Integer = 1 To cboTerm.Items.Count - 1
                    If i = 1 Then
                        dtr = cboTerm.Items(i)
                        cboTerm.Tag = dtr.Item("Id").ToString
                    Else
                        dtr = cboTerm.Items(i)
                        ' Tag is an Object holding a string here, so += appends text rather than
                        ' adding numbers.
                        cboTerm.Tag += "," & dtr.Item("Id").ToString
                    End If
                Next
            Else
                ' Any other selection puts just that one term value in the Tag.
                cboTerm.Tag = cboTerm.SelectedValue
            End If
        Else
            cboTerm.Tag = -1L
        End If
    End Sub
    ''' <summary>
    ''' Resets the screen to its starting state: reloads the combos and tool list, hides the tool
    ''' grid, clears and locks the mark boxes, rebuilds the grid and sets Save and Delete from the
    ''' action permissions for this form caption.
    ''' </summary>
    Private Sub refreshForm()
        fillCombo()
        filldgvTool()
        dgvTool.Visible = False
        cboSection.Select()
        lblMaxMark.Visible = True
        txtMaxMark.Visible = True
        txtMaxMark.Text = ""
        txtMaxMark.ReadOnly = True
        txtToolMaxMark.Text = ""
        cboSection.Select()
        initGrid()
        blView = False
        chkbxshowinReportCard.Checked = False
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        ' The school id is read again on every reset through getParams against conReg.
        strEssOnlineSchoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg, Nothing)
    End Sub

    ''' <summary>
    ''' Sums row heights of dgvTool, with the grid argument giving only the height limit; the check
    ''' runs before adding, so the result can overshoot by one row: rows of 22 against a limit of
    ''' 100 stop at 110.
    ''' </summary>
    Private Sub dgvListAutoHeight(ByVal grid As DataGridView)
        Dim totHeight As Long = 0
        For Each dgvTmpRow As DataGridViewRow In dgvTool.Rows
            If totHeight > grid.Height Then
                Exit For
            End If
            totHeight += dgvTmpRow.Height
        Next
        dgvTool.Height = totHeight
    End Sub

    Private Sub getMaxMarkSubTrial()
        ' All three combos must hold a value other than -99999; otherwise the max-mark box is
        ' cleared instead of queried.
        If cboAssessment.SelectedValue <> -99999 And cboTerm.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 Then
            strQry = "Select MaxMark from USACourseSubjectTrial Where CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                ' Only the first matching row's MaxMark is shown.
                txtMaxMark.Text = dt.Rows(0).Item("MaxMark")
            Else
                txtMaxMark.Text = ""
            End If
        Else
            txtMaxMark.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Sets courseSubTrialId for a single term, or the three per-term ids when the term is -9999;
    ''' if the assessment or trial is -99999 no id field is changed and earlier values remain.
    ''' </summary>
    Private Sub getCourseSubTrialId()
        If cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 And cboTerm.SelectedValue <> -9999 Then
            strQry = "SELECT CourseSubjectTrialId,TermId FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                courseSubTrialId = CLng(dt.Rows(0).Item("CourseSubjectTrialId"))
            Else
                ' -1 marks that no trial row exists for this combination.
                courseSubTrialId = -1
            End If
        ElseIf cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 And cboTerm.SelectedValue = -9999 Then
            ' One query fetches the trial rows for all three configured term ids, and the per-term
            ' ids are then picked from it in memory.
            strQry = "SELECT CourseSubjectTrialId,TermId FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue & " AND TermId IN(" & gcnstTerm1Id & "," & gcnstTerm2Id & "," & gcnstTerm3Id & ")" & " ORDER BY TermId"
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, Nothing)

            Dim term1Dr() As DataRow
            ' DataTable.Select filters the loaded rows without another database call; a term with
            ' no row gets -1.
            term1Dr = dt.Select("TermId=" & gcnstTerm1Id)
            If term1Dr.Count > 0 Then
                courseSubTrialTerm1Id = CLng(term1Dr(0).Item("CourseSubjectTrialId"))
            Else
                courseSubTrialTerm1Id = -1
            End If

            Dim term2Dr() As DataRow
            term2Dr = dt.Select("TermId=" & gcnstTerm2Id)
            If term2Dr.Count > 0 Then
                courseSubTrialTerm2Id = CLng(term2Dr(0).Item("CourseSubjectTrialId"))
            Else
                courseSubTrialTerm2Id = -1
            End If

            Dim term3Dr() As DataRow
            term3Dr = dt.Select("TermId=" & gcnstTerm3Id)
            If term3Dr.Count > 0 Then
                courseSubTrialTerm3Id = CLng(term3Dr(0).Item("CourseSubjectTrialId"))
            Else
                courseSubTrialTerm3Id = -1
            End If
        End If
    End Sub

    Private Function getCourseSubToolData() As DataTable
        ' Refreshes courseSubTrialId so the tool query below uses the current combo selection.
        Call getCourseSubTrialId()

        ' For a single term the tools of that trial row are listed in ToolOrder, then by name; the
        ' -9999 case returns an empty table with the same columns through WHERE 1=2.
        If cboTerm.SelectedValue <> -9999 Then
            strQry = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrialTool.ToolId, USAToolMaster.ToolName, USACourseSubjectTrialTool.MaxMark, USACourseSubjectTrialTool.ToolOrder,ShowToolInReportCard" & vbCrLf _
                    & "                      FROM USAToolMaster INNER JOIN USACourseSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId WHERE CourseSubjectTrialId=" & courseSubTrialId & " ORDER BY  USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"

        Else
            strQry = "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrialTool.ToolId, USAToolMaster.ToolName, USACourseSubjectTrialTool.MaxMark, USACourseSubjectTrialTool.ToolOrder,ShowToolInReportCard" & vbCrLf _
                    & "                      FROM USAToolMaster INNER JOIN USACourseSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId WHERE 1=2 " & " ORDER BY  USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        End If
        dt = New DataTable
        dt = getDataTable(strQry, conSchool, Nothing)
        Return dt
    End Function

    ''' <summary>
    ''' Checks the combos top to bottom and stops at the first one still at -99999, showing a
    ''' message and focusing it; True is returned only when every combo passes and isViewable
    ''' reports no conflict.
    ''' </summary>
    Private Function isValidView()
        If cboSection.SelectedValue = -99999 Then
            uMsgE("Select Section")
            cboSection.Focus()
            Return False
        ElseIf cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            uMsgE("Select Part")
            cboPart.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE("Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE("Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE("Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf isViewable() = True Then
            Return False
        End If
        Return True
    End Function

    Private Sub DisableControls()
        ' When tool marks have already been entered, every selection combo and the tool grid are
        ' locked so the existing setup cannot be changed under those marks.
        If isExistinToolMarkEntryStatus = True Then
            cboSection.Enabled = False
            cboCourse.Enabled = False
            cboPart.Enabled = False
            cboSubject.Enabled = False
            cboAssessment.Enabled = False
            cboTerm.Enabled = False
            cboTrial.Enabled = False
            dgvCourseSubjectTool.ReadOnly = True
        ElseIf isExistinToolMarkEntryStatus = False Then
            cboSection.Enabled = True
            cboCourse.Enabled = True
            cboPart.Enabled = True
            cboSubject.Enabled = True
            cboAssessment.Enabled = True
            cboTerm.Enabled = True
            cboTrial.Enabled = True
            dgvCourseSubjectTool.ReadOnly = False
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the term is -9999: the trial's MaxMark must match across its term rows, and
    ''' the shared value is kept in totTrialMaxMark; reaching the end of the function returns False,
    ''' letting the view proceed.
    ''' </summary>
    Private Function isViewable() As Boolean
        If cboTerm.SelectedValue = -9999 Then
            Dim int1 As Integer
            'check the max. mark of sub trial
            dt = New DataTable
            strQry = "SELECT USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.MaxMark" & vbCrLf _
            & "                  FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue
            dt = getDataTable(strQry, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                If dt.Rows.Count = 2 Then
                    ' With two rows of 50 and 50 the total is 50 and the view proceeds; 50 and 40
                    ' sets -1 and blocks it.
                    If dt.Rows(0).Item("MaxMark") = dt.Rows(1).Item("MaxMark") Then
                        totTrialMaxMark = dt.Rows(1).Item("MaxMark")
                        Return False
                    Else
                        totTrialMaxMark = -1
                        uMsgE("Max. Mark of 'Terms' are different")
                        Return True
                    End If
                ElseIf dt.Rows.Count = 3 Then
                    ' For three rows the first mark is the reference, so 50, 50, 40 fails because
                    ' the third row differs.
                    int1 = dt.Rows(0).Item("MaxMark")
                    If dt.Rows(1).Item("MaxMark") = int1 And dt.Rows(2).Item("MaxMark") = int1 Then
                        totTrialMaxMark = dt.Rows(1).Item("MaxMark")
                        Return False
                    Else
                        totTrialMaxMark = -1
                        uMsgE("Max. Mark of 'Terms' are different")
                        Return True
                    End If
                ElseIf dt.Rows.Count = 1 Then
                    ' A single row is taken as the total without a comparison.
                    totTrialMaxMark = dt.Rows(0).Item("MaxMark")
                Else
                    ' Reached for four or more rows, since zero rows skip this block entirely.
                    totTrialMaxMark = -1
                    uMsgE("Selected Assessment is not set for all Terms")
                    Return True
                End If
            End If
        End If
    End Function

    Private Sub firstRowStyle()
        ' Runs only when updateGridStatus found no saved tool, so the first row is the one place
        ' new entry can start.
        If existTool = False Then
            dgvCourseSubjectTool.Rows(0).DefaultCellStyle.BackColor = Color.White
            dgvCourseSubjectTool.Rows(0).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxMaxScore).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxSlOrder).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxSlNo).Value = 1
            ' Deselecting the cells keeps the first row from showing as highlighted when the grid
            ' opens.
            dgvCourseSubjectTool.Rows(0).Cells(cxSlNo).Selected = False
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = False
        End If
    End Sub

    Private Sub updateGridStatus(ByVal grid As DataGridView)
        ' existTool is recomputed from the grid on each call, not carried over from an earlier
        ' call.
        existTool = False
        Dim slno As Long = 1
        dgvCourseSubjectTool.GridColor = Color.Gray
        For Each row As DataGridViewRow In grid.Rows
            ' Rows with a serial number are live entries; rows without one are cleared of every
            ' value and locked.
            If row.Cells(cxSlNo).Value IsNot Nothing Then
                ' Saved tools keep their mark and tool fixed and allow only the order to change;
                ' new rows stay fully editable.
                If row.Cells(cxExists).Value = "True" Then
                    existTool = True
                    row.DefaultCellStyle.BackColor = gInactiveRowColor
                    row.Cells(cxSlOrder).ReadOnly = False
                    row.Cells(cxMaxScore).ReadOnly = True
                    row.Cells(cxTool).ReadOnly = True
                Else
                    row.DefaultCellStyle.BackColor = Color.White
                    row.Cells(cxSlOrder).ReadOnly = False
                    row.Cells(cxMaxScore).ReadOnly = False
                    row.Cells(cxTool).ReadOnly = False
                End If
                row.Cells(cxSlNo).Value = slno
            Else
                row.Cells(cxCourseSubToolId).Value = Nothing
                row.Cells(cxSlNo).Value = Nothing
                row.Cells(cxToolId).Value = Nothing
                row.Cells(cxTool).Value = Nothing
                row.Cells(cxMaxScore).Value = Nothing
                row.Cells(cxSlOrder).Value = Nothing
                row.DefaultCellStyle.BackColor = gInactiveRowColor
                row.ReadOnly = True
            End If
            ' The counter rises for every row, so the number shown equals the row's position even
            ' after a blank row.
            slno += 1
        Next
        If existTool = False Then
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxMaxScore).ReadOnly = False
            dgvCourseSubjectTool.Rows(0).Cells(cxSlOrder).ReadOnly = False
        End If
        firstRowStyle()
    End Sub

    Private Sub initItemGrid()
        dgvCourseSubjectTool.Columns.Clear()
        ' The column order here must match the cx column indexes used elsewhere, such as cxTool
        ' and cxMaxScore.
        uDgdfillHeader(dgvCourseSubjectTool, {"CourseSubjectTrialToolId", "Sl.No.", "ToolId", "Assessment Tool *", "Max. Mark *", "Tool Order *", "ExistTool"})
        uDgdSetColumnWidthAuto(dgvCourseSubjectTool, {0, 0.5, 0, 3, 1, 1, 0})

        udgdColumnAlign(dgvCourseSubjectTool, DataGridViewContentAlignment.MiddleLeft, {3, 4, 5})
        udgdColumnAlign(dgvCourseSubjectTool, DataGridViewContentAlignment.MiddleCenter, {1, 5})
        udgdColumnAlign(dgvCourseSubjectTool, DataGridViewContentAlignment.MiddleRight, {4})
        udgdColumnNotSortable(dgvCourseSubjectTool, {0, 1, 2, 3, 4, 5, 6})
        With dgvCourseSubjectTool
            .RowHeadersVisible = False
            ' Fifteen blank rows are added, all shaded inactive, and then only the current row is
            ' made white and editable.
            .Rows.Add(15)
            .DefaultCellStyle.BackColor = gInactiveRowColor
            .Rows(0).Cells(cxSlNo).Value = 1
            .CurrentRow.DefaultCellStyle.BackColor = Color.White
            .CurrentRow.ReadOnly = False
            .Columns(cxSlNo).ReadOnly = True
            .GridColor = Color.Gray
            ' updateGridStatus then locks every row without a serial number, leaving the first row
            ' as the entry point.
            updateGridStatus(dgvCourseSubjectTool)
        End With
    End Sub

    ''' <summary>
    ''' Gathers the tool ids already used by mark entries or by tool criteria into one table.
    ''' </summary>
    Private Function getSubTrialTool() As DataTable
        dt = New DataTable
        Dim dtToolMark As New DataTable
        strQry = "SELECT DISTINCT CourseSubjectTrialToolId FROM USAToolMarkEntryDet"
        dt = getDataTable(strQry, conSchool, Nothing)
        strQry = "SELECT DISTINCT CourseSubjectTrialToolId FROM USACourseSubjectToolCriteria"
        dtToolMark = getDataTable(strQry, conSchool, Nothing)
        ' Merge appends the second table's rows, so an id used in both sources appears twice.
        dt.Merge(dtToolMark)
        Return dt
    End Function

End Class
