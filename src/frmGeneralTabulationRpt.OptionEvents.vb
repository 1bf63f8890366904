' Event handlers for the options panel of this report form. They restyle the options, enable or
' disable the filter inputs and move keyboard focus. Nearly every change to a radio button,
' checkbox, filter text box or assessment combo calls initGrid and then refreshGrid, so the grid
' is rebuilt from whatever options are set at that moment. Among the filter radios rbnTop,
' rbnAverage, rbnLast, rbnGreater, rbnLesser and rbnBetween, checking one clears and disables the
' text boxes of the others and enables its own. ChkStudentswise can only be turned on after
' chkSubjectwise, and while it is on it locks that whole filter group. Pressing Enter walks focus
' through a fixed path, and each step from a text box or grouping option ends in OptionFocus with
' a step index.
Partial Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form

#Region " Grid All and Male Radio Button Check Changed Event "

    ''' <summary>
    ''' Radio CheckedChanged fires twice per switch, once for the button losing the check and once
    ''' for the one gaining it. Only the gaining call rebuilds the grid, so one click causes one
    ''' rebuild; the losing call only restores the regular font.
    ''' </summary>
    Private Sub rbnAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnAll.CheckedChanged
        If rbnAll.Checked = True Then
            rbnAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            initGrid()
            refreshGrid()
        Else
            rbnAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as rbnAll: bold and rebuild the grid when checked, regular font when unchecked.
    ''' </summary>
    Private Sub rbnMale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnMale.CheckedChanged
        If rbnMale.Checked = True Then
            rbnMale.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            initGrid()
            refreshGrid()
        Else
            rbnMale.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' LoadFlag is True only while init runs, so any code that reads it can tell setup from user
    ''' changes. Focus then goes to cboSection, the first stop in the Enter-key path.
    ''' </summary>
    Private Sub frmGeneralTabulationRpt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadFlag = True
            init()
            LoadFlag = False

            cboSection.Focus()
            cboSection.Select()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


#Region "Fill Informations"

    ''' <summary>
    ''' Enter in the assessment combo jumps straight to the first filter radio, rbnTop.
    ''' </summary>
    Private Sub cboAssess_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CboAssessType.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnTop.Focus()
        End If
    End Sub

    ''' <summary>
    ''' This is wired to TabIndexChanged rather than a selection event, and it fills the course list
    ''' only when cboSection is the active control. The IsNothing check comes first because
    ''' ActiveControl can be Nothing, and AndAlso keeps .Name from being read in that case.
    ''' </summary>
    Private Sub cboSection_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSection.TabIndexChanged
        If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSection" Then
            fillCourse()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The three basis radios (rbnAssess, rbnPeriAssess, rbnTerm) share lblAssess and
    ''' CboAssessType. The two assessment modes show the combo and relabel it, and all three refill
    ''' the term list. FillOptionCombo sits outside the If, so it runs on both the checking and the
    ''' unchecking event; switching from rbnAssess to rbnTerm calls it twice.
    ''' </summary>
    Private Sub rbnAssess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnAssess.CheckedChanged
        If rbnAssess.Checked = True Then
            rbnAssess.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            lblAssess.Text = "Assessment"
            ' lblstar is shown together with the combo and hidden again by rbnTerm, so it only
            ' appears when an assessment type applies.
            CboAssessType.Visible = True
            lblstar.Visible = True

            initGrid()
            refreshGrid()

            fillTerm()
            lblTerm.Visible = True

        Else
            rbnAssess.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        End If
        FillOptionCombo()
    End Sub

    ''' <summary>
    ''' Identical to rbnAssess except for the label text, so both modes reuse the same combo.
    ''' </summary>
    Private Sub rbnPeriAssess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnPeriAssess.CheckedChanged
        If rbnPeriAssess.Checked = True Then
            rbnPeriAssess.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            lblAssess.Text = "Periodic Assessment Group"
            CboAssessType.Visible = True
            lblstar.Visible = True

            initGrid()
            refreshGrid()

            fillTerm()
            lblTerm.Visible = True

        Else
            rbnPeriAssess.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        End If
        FillOptionCombo()
    End Sub

    ''' <summary>
    ''' In term mode, lblAssess is emptied and the combo, star and term label are hidden, but
    ''' fillTerm still runs, so the term list stays current.
    ''' </summary>
    Private Sub rbnTerm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnTerm.CheckedChanged
        If rbnTerm.Checked Then
            rbnTerm.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)

            lblAssess.Text = ""
            CboAssessType.Visible = False
            lblstar.Visible = False

            initGrid()
            refreshGrid()

            fillTerm()
            lblTerm.Visible = False

        Else
            rbnTerm.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        End If
        FillOptionCombo()
    End Sub

    ''' <summary>
    ''' Each filter radio keeps one input active: it clears the other filter boxes, then disables
    ''' them and enables its own. Clearing comes before the rebuild, so stale values from another
    ''' mode never reach the grid.
    ''' </summary>
    Private Sub rbnTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnTop.CheckedChanged
        If rbnTop.Checked = True Then
            rbnTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            uTxtClear(txtAverage, txtLast, txtGreater, txtLesser, txtBWFrom, txtBWTo)
            uEnableControls(False, txtAverage, txtLast, txtGreater, txtLesser, txtBWFrom, txtBWTo)
            uEnableControls(True, txtTop)
            initGrid()
            refreshGrid()
        Else
            rbnTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' The same exclusive-input pattern as rbnTop, with txtAverage as the only enabled box.
    ''' </summary>
    Private Sub rbnAverage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnAverage.CheckedChanged
        If rbnAverage.Checked = True Then
            rbnAverage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            uTxtClear(txtTop, txtLast, txtGreater, txtLesser, txtBWFrom, txtBWTo)
            uEnableControls(False, txtTop, txtLast, txtGreater, txtLesser, txtBWFrom, txtBWTo)
            uEnableControls(True, txtAverage)

            initGrid()
            refreshGrid()
        Else
            rbnAverage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' The same exclusive-input pattern, with txtLesser as the only enabled box.
    ''' </summary>
    Private Sub rbnLesser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnLesser.CheckedChanged
        If rbnLesser.Checked = True Then
            rbnLesser.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            uTxtClear(txtAverage, txtLast, txtGreater, txtTop, txtBWFrom, txtBWTo)
            uEnableControls(False, txtAverage, txtLast, txtGreater, txtTop, txtBWFrom, txtBWTo)
            uEnableControls(True, txtLesser)
            initGrid()
            refreshGrid()
        Else
            rbnLesser.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' The same exclusive-input pattern, with txtLast as the only enabled box.
    ''' </summary>
    Private Sub rbnLast_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnLast.CheckedChanged
        If rbnLast.Checked = True Then
            rbnLast.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            uTxtClear(txtAverage, txtTop, txtGreater, txtLesser, txtBWFrom, txtBWTo)
            uEnableControls(False, txtAverage, txtTop, txtGreater, txtLesser, txtBWFrom, txtBWTo)
            uEnableControls(True, txtLast)
            initGrid()
            refreshGrid()
        Else
            rbnLast.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' The same exclusive-input pattern, with txtGreater as the only enabled box.
    ''' </summary>
    Private Sub rbnGreater_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnGreater.CheckedChanged
        If rbnGreater.Checked = True Then
            rbnGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            uTxtClear(txtAverage, txtLast, txtTop, txtLesser, txtBWFrom, txtBWTo)
            uEnableControls(False, txtAverage, txtLast, txtTop, txtLesser, txtBWFrom, txtBWTo)
            uEnableControls(True, txtGreater)
            initGrid()
            refreshGrid()
        Else
            rbnGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Between is the one mode with two inputs: the list here has five boxes, not six, because
    ''' txtBWFrom and txtBWTo both stay enabled.
    ''' </summary>
    Private Sub rbnBetween_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnBetween.CheckedChanged
        If rbnBetween.Checked = True Then
            rbnBetween.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            uTxtClear(txtAverage, txtLast, txtGreater, txtLesser, txtTop)
            uEnableControls(False, txtAverage, txtLast, txtGreater, txtLesser, txtTop)
            uEnableControls(True, txtBWFrom, txtBWTo)
            initGrid()
            refreshGrid()
        Else
            rbnBetween.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' The grouping radios rbnCourse and rbnDivision only restyle and rebuild; they have no inputs
    ''' of their own.
    ''' </summary>
    Private Sub rbnCourse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnCourse.CheckedChanged
        If rbnCourse.Checked = True Then
            rbnCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            initGrid()
            refreshGrid()
        Else
            rbnCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    Private Sub rbnDivision_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnDivision.CheckedChanged
        If rbnDivision.Checked = True Then
            rbnDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Bold)
            initGrid()
            refreshGrid()
        Else
            rbnDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Enter on a filter radio moves into its text box. Enter in that text box then hands off to
    ''' OptionFocus(1).
    ''' </summary>
    Private Sub rbnTop_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnTop.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtTop.Focus()
        End If
    End Sub

    Private Sub txtTop_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTop.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(1)
        End If
    End Sub

    Private Sub rbnAverage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnAverage.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtAverage.Focus()
        End If
    End Sub

    Private Sub txtAverage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAverage.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(1)
        End If
    End Sub

    Private Sub rbnLast_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnLast.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtLast.Focus()
        End If
    End Sub

    Private Sub txtLast_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLast.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(1)
        End If
    End Sub

    ''' <summary>
    ''' Turning subject-wise on enables ChkStudentswise only when cboCourse's selected value is not
    ''' -9999, so with that value student-wise stays disabled. Turning subject-wise off also
    ''' unchecks student-wise before disabling it, so ChkStudentswise is never left checked without
    ''' subject-wise. The grid is rebuilt in both branches.
    ''' </summary>
    Private Sub chkSubjectwise_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSubjectwise.CheckedChanged
        If chkSubjectwise.Checked = True Then

            If cboCourse.SelectedValue <> -9999L Then
                ChkStudentswise.Enabled = True
            End If

        Else
            ' Unchecking here raises ChkStudentswise_CheckedChanged, which re-enables the filter
            ' group and rebuilds the grid before the rebuild below runs.
            ChkStudentswise.Checked = False
            ChkStudentswise.Enabled = False
        End If

        initGrid()
        refreshGrid()
    End Sub

    ''' <summary>
    ''' The top, average and last boxes are filtered by decimalTextBox, while the greater, lesser
    ''' and between boxes use PercentageTextBox. Every one of them passes the same True, 2, False
    ''' arguments.
    ''' </summary>
    Private Sub txtTop_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTop.KeyPress
        decimalTextBox(sender, True, e, 2, False)
    End Sub

    ''' <summary>
    ''' The student picker reports its choice through gSelectReturnId, and -1 means nothing was
    ''' chosen, so the current selection is kept. The cursor goes back to Default both on the normal
    ''' path and in the Catch, so an error never leaves the wait cursor showing.
    ''' </summary>
    Private Sub btnSelStudents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelStudents.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            showStudents(AvoidAdmnNo)
            If gSelectReturnId <> -1 Then
                ' The returned id is stored in strSelCont before loadStudents uses it, so the
                ' selection is kept on the form.
                strSelCont = gSelectReturnId
                loadStudents(strSelCont)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtAverage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAverage.KeyPress
        decimalTextBox(sender, True, e, 2, False)
    End Sub

    Private Sub txtLast_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLast.KeyPress
        decimalTextBox(sender, True, e, 2, False)
    End Sub

    Private Sub txtGreater_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGreater.KeyPress
        PercentageTextBox(sender, True, e, 2, False)
    End Sub

    Private Sub txtLesser_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLesser.KeyPress
        PercentageTextBox(sender, True, e, 2, False)
    End Sub

    Private Sub txtBWFrom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBWFrom.KeyPress
        PercentageTextBox(sender, True, e, 2, False)
    End Sub

    Private Sub txtBWTo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBWTo.KeyPress
        PercentageTextBox(sender, True, e, 2, False)
    End Sub

    ''' <summary>
    ''' Enter in cboSection moves to cboCourse, the next step in the keyboard path.
    ''' </summary>
    Private Sub cboSection_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSection.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboCourse.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter on either assessment radio goes to CboAssessType, where the assessment type is chosen.
    ''' </summary>
    Private Sub rbnAssess_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnAssess.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboAssessType.Focus()
        End If
    End Sub

    Private Sub rbnPeriAssess_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnPeriAssess.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboAssessType.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Term mode hides CboAssessType, so Enter here skips it and goes straight to rbnTop.
    ''' </summary>
    Private Sub rbnTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnTop.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Between needs two values, so Enter goes to txtBWFrom, then to txtBWTo, and only then to
    ''' OptionFocus(1).
    ''' </summary>
    Private Sub rbnBetween_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnBetween.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtBWFrom.Focus()
        End If
    End Sub

    Private Sub txtBWFrom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBWFrom.KeyDown
        If e.KeyValue = Keys.Enter Then
            txtBWTo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Student-wise mode disables every filter radio and box and clears the boxes, so no threshold
    ''' is applied. rbnAverage and txtAverage appear twice in each list, which has no extra effect.
    ''' </summary>
    Private Sub ChkStudentswise_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkStudentswise.CheckedChanged
        If ChkStudentswise.Checked Then
            uEnableControls(False, rbnTop, txtTop, _
                            rbnAverage, txtAverage, _
                            rbnLast, txtLast, rbnAverage, txtAverage, _
                            rbnGreater, txtGreater, _
                            rbnLesser, txtLesser, _
                            rbnBetween, txtBWFrom, txtBWTo)

            uTxtClear(txtTop, txtAverage, txtLast, txtGreater, txtLesser, txtBWFrom, txtBWTo)

        Else
            uEnableControls(True, rbnTop, txtTop, _
                            rbnAverage, txtAverage, _
                            rbnLast, txtLast, rbnAverage, txtAverage, _
                            rbnGreater, txtGreater, _
                            rbnLesser, txtLesser, _
                            rbnBetween, txtBWFrom, txtBWTo)
            ' Setting False and then True forces rbnTop's checked branch to run exactly once. If
            ' rbnTop was already checked, the False raises its unchecked branch and the True
            ' raises the checked one. If it was not checked, the False changes nothing and only
            ' the True fires. Either way the other boxes are cleared and disabled and txtTop is
            ' enabled.
            rbnTop.Checked = False
            rbnTop.Checked = True

        End If

        ' This rebuild runs after the rbnTop handler has already rebuilt the grid, so leaving
        ' student-wise mode rebuilds it twice.
        initGrid()
        refreshGrid()
    End Sub

    Private Sub txtGreater_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGreater.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(1)
        End If
    End Sub

    ''' <summary>
    ''' Every filter box rebuilds the grid on each text change, so typing "75" rebuilds it twice,
    ''' once for "7" and once for "75".
    ''' </summary>
    Private Sub txtTop_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTop.TextChanged
        initGrid()
        refreshGrid()
    End Sub

    Private Sub txtAverage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAverage.TextChanged
        initGrid()
        refreshGrid()
    End Sub

    Private Sub txtLast_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLast.TextChanged
        initGrid()
        refreshGrid()
    End Sub

    Private Sub txtGreater_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGreater.TextChanged
        initGrid()
        refreshGrid()
    End Sub

    Private Sub txtLesser_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLesser.TextChanged
        initGrid()
        refreshGrid()
    End Sub

    Private Sub txtBWFrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBWFrom.TextChanged
        initGrid()
        refreshGrid()
    End Sub

    Private Sub txtBWTo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBWTo.TextChanged
        initGrid()
        refreshGrid()
    End Sub

    Private Sub txtLesser_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLesser.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(1)
        End If
    End Sub

    Private Sub txtBWTo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBWTo.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(1)
        End If
    End Sub

    ''' <summary>
    ''' Enter on the grouping radios and the three checkboxes hands off to OptionFocus with indexes
    ''' 2 to 6, in the order course, division, subject-wise, student-wise, promotion-based.
    ''' </summary>
    Private Sub rbnCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(2)
        End If
    End Sub

    Private Sub rbnDivision_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(3)
        End If
    End Sub

    Private Sub chkSubjectwise_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chkSubjectwise.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(4)
        End If
    End Sub

    Private Sub ChkStudentswise_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChkStudentswise.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(5)
        End If
    End Sub

    Private Sub ChkPromotionBased_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChkPromotionBased.KeyDown
        If e.KeyValue = Keys.Enter Then
            OptionFocus(6)
        End If
    End Sub

    ''' <summary>
    ''' Choosing a different assessment type rebuilds the grid at once.
    ''' </summary>
    Private Sub CboAssessType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboAssessType.SelectedIndexChanged
        initGrid()
        refreshGrid()
    End Sub

    ''' <summary>
    ''' In student-wise mode, each scroll invalidates a strip at the top of the grid's display
    ''' rectangle that is half the column header height, so that part is repainted. VB's / gives a
    ''' Double, which is rounded when stored in the Integer Height: a header of 40 gives 20, and a
    ''' header of 41 gives 20.5, which rounds to even, 20.
    ''' </summary>
    Private Sub dgvTrialMarkEntryRpt_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles dgvTrialMarkEntryRpt.Scroll
        Try
            If ChkStudentswise.Checked Then
                Dim Rect As Rectangle = dgvTrialMarkEntryRpt.DisplayRectangle
                Rect.Height = (dgvTrialMarkEntryRpt.ColumnHeadersHeight / 2)
                dgvTrialMarkEntryRpt.Invalidate(Rect)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Toggling promotion-based only rebuilds the grid; initGrid and refreshGrid read the checkbox
    ''' state.
    ''' </summary>
    Private Sub ChkPromotionBased_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkPromotionBased.CheckedChanged
        initGrid()
        refreshGrid()
    End Sub
End Class
