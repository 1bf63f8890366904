' Drives the assessment-criteria form: a cascade of combo boxes from section down to tool, where
' each selection made by the user refills the combos below it and clears the grid and the max-mark
' boxes. Picking the custom entry in the trial combo opens a checklist panel over the form and
' disables everything else. customOKSave gathers the ticked ids into strarray and index, customAdd
' stores them in dsCustom as a Name/Condition/Id row, listCheck reads that row back to re-tick
' items, and contentDelete drops it. Show, Save and Delete validate first, and Save and Delete do
' their work in a transaction on conSchool that is rolled back on failure. Enter-key handlers step
' focus along the combos and buttons.
Partial Public Class frmCourseSubjectCriteria
    Inherits Form

    ''' <summary>
    ''' Rebuilds the checklist from cbo and re-ticks the ids saved under name. Combo entries from
    ''' index 2 onward are copied. Column 0 of each entry becomes SubItems(1), which is matched
    ''' against the ids here and parsed by customOKSave, and column 1 becomes SubItems(2). A new
    ''' ListViewItem has empty text, so the first list column stays blank.
    ''' </summary>
    Private Sub listCheck(name As String, cbo As ComboBox) 'changing comboBox
        ' arrayId is only reassigned when dsCustom has a row for name, so it is cleared first to
        ' stop ids from an earlier selection being ticked.
        If Not IsNothing(arrayId) Then Array.Clear(arrayId, 0, arrayId.Length)
        lstCustom.Items.Clear()
        If cbo.Name = cboTrial.Name Then
            For row As Integer = 2 To cbo.Items.Count - 1
                Dim item As New ListViewItem
                item.SubItems.Add(cbo.Items(row)(0))
                item.SubItems.Add(cbo.Items(row)(1))
                lstCustom.Items.Add(item)
            Next
        Else
            For row As Integer = 2 To cbo.Items.Count - 1
                Dim item As New ListViewItem
                item.SubItems.Add(cbo.Items(row)(0))
                item.SubItems.Add(cbo.Items(row)(1))
                lstCustom.Items.Add(item)
            Next
        End If

        ' If several rows share name, the last one wins. Example: Id "3,8" splits into {"3","8"},
        ' and the items whose SubItems(1) reads 3 or 8 get ticked.
        For row As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(row).Item("Name") = name Then
                arrayId = Split(dsCustom.Tables(0).Rows(row).Item("Id"), ",")
            End If
        Next

        If Not IsNothing(arrayId) Then
            For row As Integer = 0 To arrayId.Length - 1
                For rw As Integer = 0 To lstCustom.Items.Count - 1
                    If arrayId(row) = lstCustom.Items(rw).SubItems(1).Text Then
                        lstCustom.Items(rw).Checked = True
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Joins the first index entries of value into a comma list and appends it to dsCustom as one
    ''' row keyed by Name. It relies on index having been set by customOKSave beforehand. Example:
    ''' value {4, 7, 9} with index 3 gives Id "4,7,9" and, for Name "Trial", Condition "Trial
    ''' IN(4,7,9) ".
    ''' </summary>
    Private Sub customAdd(Name As String, value As Integer())
        dsCustom.AcceptChanges()
        For row As Integer = 0 To index - 1
            If row = 0 Then
                customCourseId = value(row)
            Else
                customCourseId = customCourseId & "," & value(row)
            End If
        Next
        Dim cdt As String = Name & " IN(" & customCourseId & ") "
        ' The row count taken before Add equals the position of the row Add appends, so msrow
        ' addresses the new row.
        Dim msrow As Integer = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(msrow).Item("Name") = Name
        dsCustom.Tables(0).Rows(msrow).Item("Condition") = cdt
        dsCustom.Tables(0).Rows(msrow).Item("Id") = customCourseId
    End Sub

    ''' <summary>
    ''' Opens the checklist panel as a drop-down under cbo and disables every other input and action
    ''' while it is open. cboTrial is not in the disabled list, so the trial combo stays usable.
    ''' </summary>
    Private Sub showSelectCustom(cbo As ComboBox)
        PnlCustom.Visible = True
        uEnableControls(False, dgvCourseSubjectCriteria, cboSection, cboCourse, cboPart, cboSubject, cboAssessment, cboTerm, cboTool, txtMaxMark, txtCriteriaMaxmark, btnSave, btnShow, btnDelete)
        PnlCustom.Focus()
        ' cbo's Left and Top are relative to grpCSC, so the group box offsets are added to get a
        ' form position just below the combo's bottom edge. Example: a combo at (10, 40) with
        ' height 21 inside a group at (5, 100) puts the panel at (15, 161).
        PnlCustom.Location = New Point(cbo.Left + grpCSC.Left, cbo.Top + cbo.Height + grpCSC.Top)
        PnlCustom.BringToFront()
    End Sub

    ''' <summary>
    ''' Removes every dsCustom row whose Name matches, so listCheck afterwards finds no saved ids
    ''' for that key.
    ''' </summary>
    Private Sub contentDelete(Name As String)
        For row As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(row).Item("Name") = Name Then
                dsCustom.Tables(0).Rows(row).Delete()
            End If
        Next
        ' AcceptChanges makes the deletions final, taking the marked rows out of the table instead
        ' of leaving them flagged as deleted.
        dsCustom.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Collects the ids of the ticked checklist items into strarray as integers. CInt throws if a
    ''' SubItems(1) text is not numeric.
    ''' </summary>
    Private Sub customOKSave()
        ' Clearing first zeroes slots left over from an earlier, longer selection, so only the
        ' first index entries are meaningful afterwards; customAdd reads just those.
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        ' strarray is grown to hold every item. After the loop, index holds the number
        ' of checked items, which customAdd reads.
        For row As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(row).Checked Then
                strarray(index) = CInt(lstCustom.Items(row).SubItems(1).Text)
                index = index + 1
            End If
        Next
    End Sub
    'load function
    Private Sub frmCourseSubjectCriteria_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The permission checks run after init, so their result is the final enabled state of
            ' Save and Delete.
            init()
            'save and delete button enable initialiation
            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            ' A load error is caught and reported through errorTrap, and the form still opens.
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Top of the cascade: a new section refills every combo below it in order from course down to
    ''' tool, then clears the grid and both max-mark boxes. The lower handlers follow the same
    ''' pattern, each starting one level further down.
    ''' </summary>
    Private Sub cboSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            'fill type field combo
            If Not IsNothing(Me.ActiveControl) Then
                ' Only reacts when the user is on this combo. The fill calls change the lower
                ' combos from code, which raises their SelectedIndexChanged too. Because focus is
                ' still here, those handlers skip their own cascade.
                If Me.ActiveControl.Name = "cboSection" Then
                    If cboSection.SelectedValue <> Nothing Then
                        fillCourse()
                        fillPart()
                        fillSubject()
                        fillAssessment()
                        fillInitTerm()
                        fillInitTrial()
                        fillInitTool()
                        initGrid()
                        uTxtClear(txtMaxMark, txtCriteriaMaxmark)
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            'fill type field combo
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        ' Section is left alone; only part and the levels below it are refilled.
                        fillPart()
                        fillSubject()
                        fillAssessment()
                        fillInitTerm()
                        fillInitTrial()
                        fillInitTool()
                        initGrid()
                        uTxtClear(txtMaxMark, txtCriteriaMaxmark)
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            'fill type field combo
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboPart" Then
                    If cboPart.SelectedValue <> Nothing Then
                        fillSubject()
                        fillAssessment()
                        fillInitTerm()
                        fillInitTrial()
                        fillInitTool()
                        initGrid()
                        ' Parts matching gcnstPart2 or gcnstPart3 hide the max-mark inputs and
                        ' their labels, and maxScoreVisible keeps the same state in a field.
                        If cboPart.Text = gcnstPart2 Or cboPart.Text = gcnstPart3 Then
                            'maxmark textbox initialization
                            txtMaxMark.Visible = False
                            lblMaxMark.Visible = False
                            txtCriteriaMaxmark.Visible = False
                            lblTotalMaxmark.Visible = False
                            maxScoreVisible = False
                        Else
                            txtMaxMark.Visible = True
                            lblMaxMark.Visible = True
                            txtCriteriaMaxmark.Visible = True
                            lblTotalMaxmark.Visible = True
                            maxScoreVisible = True
                        End If
                        'maxmark textbox empty
                        uTxtClear(txtMaxMark, txtCriteriaMaxmark)
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            'fill type field combo
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then
                        fillAssessment()
                        fillInitTerm()
                        fillInitTrial()
                        fillInitTool()
                        ' For those parts the assessment is chosen automatically. Index 1 is
                        ' selected and term, trial and tool are filled here directly, because
                        ' setting SelectedIndex from code while cboSubject has focus does not run
                        ' the cboAssessment cascade.
                        If cboPart.Text = gcnstPart2 Or cboPart.Text = gcnstPart3 Then
                            If cboAssessment.Items.Count > 1 Then
                                'intermidiate assessment select
                                cboAssessment.SelectedIndex = 1

                                fillTerm()
                                fillTrial()
                                fillTool()
                                ' Index 2 is the first entry past the two leading ones that
                                ' listCheck also skips, and it is only selected when such an entry
                                ' exists.
                                If cboTrial.Items.Count > 2 Then
                                    cboTrial.SelectedIndex = 2
                                End If
                            End If
                        End If
                        initGrid()
                        'texboxempty
                        uTxtClear(txtMaxMark, txtCriteriaMaxmark)
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> Nothing Then
                        fillTerm()
                        fillTrial()
                        fillTool()
                        uTxtClear(txtMaxMark, txtCriteriaMaxmark)
                        initGrid()
                    End If
                    ' The boxes are cleared again even when SelectedValue is empty, so a blank
                    ' assessment never leaves old max marks showing.
                    uTxtClear(txtMaxMark, txtCriteriaMaxmark)
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        ' ctrl records which combo last drove the selection.
                        ctrl = cboTerm
                        uTxtClear(txtMaxMark, txtCriteriaMaxmark)
                        ' Unbinding the trial combo and dropping the saved custom trial ids before
                        ' fillTrial runs keeps a custom choice made under the old term from
                        ' carrying over.
                        cboTrial.DataSource = Nothing
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Trial)
                        fillTrial()
                        fillTool()
                        initGrid()
                        cboTerm.Focus()
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    ' -99999 and Nothing are ignored. Any other value either opens the custom
                    ' panel when it is -9998 or is handled as an ordinary trial.
                    If (cboTrial.SelectedValue <> -99999L) And (cboTrial.SelectedValue <> Nothing) Then
                        ctrl = cboTrial
                        txtMaxMark.Text = ""
                        txtCriteriaMaxmark.Text = ""
                        If cboTrial.SelectedValue = -9998L Then 'custom selection
                            ' listCheck has to run before the panel is shown, so the list already
                            ' holds the trial entries with the earlier custom ids ticked.
                            ' cmbString keeps which custom key the panel is editing.
                            listCheck(clscustomarray.Trial, cboTrial)
                            showSelectCustom(cboTrial)
                            cmbString = clscustomarray.Trial
                            cboTrial.Focus()
                        Else
                            ' Choosing an ordinary trial ends any custom selection: stale ids are
                            ' cleared, the panel is hidden and the form is re-enabled, including
                            ' cboTrial.
                            If Not IsNothing(arrayId) Then Array.Clear(arrayId, 0, arrayId.Length)
                            PnlCustom.Visible = False
                            ' uEnableControls switches Save and Delete on unconditionally, so the
                            ' permission checks just below must come after it to switch them back
                            ' off for users without those actions.
                            uEnableControls(True, dgvCourseSubjectCriteria, cboSection, cboCourse, cboPart, cboSubject, cboAssessment, cboTerm, cboTrial, cboTool, txtMaxMark, txtCriteriaMaxmark, btnShow, btnSave, btnDelete)
                            'save and delete button enable initialiation
                            btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
                            btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
                            contentDelete(clscustomarray.Trial)
                            fillTool()
                            initGrid()
                            txtMaxMark.Text = ""
                            txtCriteriaMaxmark.Text = ""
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

    Private Sub cboTool_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTool.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTool" Then
                    If cboTool.SelectedValue <> Nothing Then
                        ' Only txtMaxMark is cleared here, while txtCriteriaMaxmark keeps its
                        ' value. getMaxMarkS runs after the grid has been reset.
                        uTxtClear(txtMaxMark)
                        initGrid()
                        getMaxMarkS()
                    End If
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnShow_Click(sender As Object, e As EventArgs) Handles btnShow.Click
        Try
            If isValidView() Then
                initFillGrid()
                fillGrid()
                dgvCourseSubjectCriteria.ClearSelection()
                ' If fillGrid leaves no rows, Rows(0) throws and errorTrap reports it. Otherwise
                ' the criteria cell of the first row is selected.
                dgvCourseSubjectCriteria.Rows(0).Cells(cxAssessmentCriteria).Selected = True
                dgvCourseSubjectCriteria.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' bTrans is true only between BeginTransaction and Commit, so the Catch rolls back only a
        ' transaction that is still open. A failure in the refresh steps after Commit leaves the
        ' committed delete in place.
        Dim cT As OleDb.OleDbTransaction = Nothing
        Dim bTrans As Boolean = False
        Try
            If isValidDelete() Then
                ' No transaction is opened unless the user confirms the delete.
                If uMsgBoxDelete(cnstformCaption, cnstformCaption) Then
                    cT = conSchool.BeginTransaction
                    bTrans = True
                    delete(cT)
                    cT.Commit()
                    bTrans = False
                    ' Refresh the form
                    initcombo()
                    refreshform()
                    cboSection.Focus()
                End If
            End If
        Catch ex As Exception
            If bTrans Then cT.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, cnstformCaption)
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim cT As OleDb.OleDbTransaction = Nothing
        Dim bTrans As Boolean = False
        Try
            Me.Cursor = Cursors.WaitCursor
            If isValidSave() Then
                ' Ids are resolved before the transaction opens, so a failure there never starts
                ' one.
                getCourseSubjectTermTrialToolId()
                cT = conSchool.BeginTransaction
                bTrans = True
                save(cT)
                cT.Commit()
                bTrans = False
                refreshSaveform()
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            If bTrans Then cT.Rollback()
            Me.Cursor = Cursors.Default
            ' Save failures are shown with uMsgE rather than errorTrap.
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' initcombo runs before refreshform, the same order used after a delete.
            initcombo()
            refreshform()
            cboSection.Focus()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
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
    ''' Among the buttons, Enter steps focus from Save to Delete to Refresh to Close, one step per
    ''' handler.
    ''' </summary>
    Private Sub btnSave_KeyDown(sender As Object, e As KeyEventArgs) Handles btnSave.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnDelete.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_KeyDown(sender As Object, e As KeyEventArgs) Handles btnDelete.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnRefresh.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_KeyDown(sender As Object, e As KeyEventArgs) Handles btnRefresh.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnClose.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus down the selection order, one step per handler: Section, Course, Part,
    ''' Subject, Assessment, Term, Trial, Tool, then the Show button.
    ''' </summary>
    Private Sub cboSection_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSection.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboPart.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter skips past the custom panel to the tool combo.
    ''' </summary>
    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTool.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Tool is the last combo, so Enter here hands focus to Show and ends the chain.
    ''' </summary>
    Private Sub cboTool_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTool.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnShow.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
