' Event handlers for a grade-count report form: they keep the dependent filter controls in step
' and hide the report viewer when most filters change, so an old report is not shown until View is
' clicked again. Refresh work is handed to form methods (FillOptionCombo, SetPromotionCheck,
' ShowGradeOption, EnableOptionCombo, fillStudents), and each handler chooses which of them a
' given change needs. Combo handlers act only when that combo is the form's ActiveControl, so
' index changes raised while code refills a list are ignored. BtnGradeno opens a comparison panel,
' pnlgradeno, which disables Grpmain until a comparison is chosen, the button is clicked again or
' Escape is pressed. Errors reset the cursor and are passed to errorTrap.
Imports Microsoft.Reporting.WinForms
Partial Public Class FrmGradeCountRpt
    Inherits System.Windows.Forms.Form


#Region "Controls"
    ''' <summary>
    ''' The ActiveControl name check means only a user's own pick in cboSubject runs the refresh;
    ''' changes made from code while cboSubject lacks focus do nothing. A subject change refreshes
    ''' the option combo, the promotion check and the grade option area, in that order.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    ' The wait cursor is reset on the normal path below and again in the Catch
                    ' block, because an exception skips the normal reset.
                    Me.Cursor = Cursors.WaitCursor
                    FillOptionCombo()
                    SetPromotionCheck()
                    Me.rvGradeCountRpt.Visible = False
                    ShowGradeOption()
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            ' An exception skips the normal cursor reset, so the Catch block restores the default
            ' cursor before reporting the message.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A term change refills only the option combo. Unlike a subject change, it leaves the
    ''' promotion check and grade options as they are.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    Me.Cursor = Cursors.WaitCursor
                    FillOptionCombo()
                    Me.rvGradeCountRpt.Visible = False
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when this button becomes checked and when it becomes unchecked.
    ''' The font, enabling, refill and promotion steps run on either change.
    ''' </summary>
    Private Sub rbnAssess_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnAssess.CheckedChanged
        Try
            If rbnAssess.Checked = True Then
                rbnAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            Else
                rbnAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
            EnableOptionCombo()
            FillOptionCombo()
            SetPromotionCheck()
            Me.rvGradeCountRpt.Visible = False
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbnPeriAssess_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnPeriAssess.CheckedChanged
        Try
            If rbnPeriAssess.Checked = True Then
                rbnPeriAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            Else
                rbnPeriAssess.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
            EnableOptionCombo()
            FillOptionCombo()
            SetPromotionCheck()
            Me.rvGradeCountRpt.Visible = False
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The term option re-enables the option combo and updates the promotion check but, unlike the
    ''' two assessment options, does not call FillOptionCombo.
    ''' </summary>
    Private Sub rbnTerm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnTerm.CheckedChanged
        Try
            If rbnTerm.Checked = True Then
                rbnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            Else
                rbnTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
            EnableOptionCombo()
            SetPromotionCheck()
            Me.rvGradeCountRpt.Visible = False
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Student picking is enabled only when this option becomes checked. Unchecking it does not
    ''' disable picking; rbnCourse and rbnDivision do that. ShowGradeOption and fillStudents run on
    ''' both changes.
    ''' </summary>
    Private Sub rbnStudent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnStudent.CheckedChanged
        Try
            If rbnStudent.Checked = True Then
                rbnStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
                Me.CboStudent.Enabled = True
                Me.btnSelStudent.Enabled = True
                Me.rvGradeCountRpt.Visible = False
            Else
                rbnStudent.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
            ShowGradeOption()
            fillStudents()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Selecting Course grouping turns off student picking and hides the viewer. Unchecking it only
    ''' restyles the font.
    ''' </summary>
    Private Sub rbnCourse_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnCourse.CheckedChanged
        Try
            If rbnCourse.Checked = True Then
                rbnCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
                Me.CboStudent.Enabled = False
                Me.btnSelStudent.Enabled = False
                Me.rvGradeCountRpt.Visible = False
            Else
                rbnCourse.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Selecting Division works like selecting Course: student picking is turned off and the viewer
    ''' is hidden.
    ''' </summary>
    Private Sub rbnDivision_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnDivision.CheckedChanged
        Try
            If rbnDivision.Checked = True Then
                rbnDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
                Me.CboStudent.Enabled = False
                Me.btnSelStudent.Enabled = False
                Me.rvGradeCountRpt.Visible = False
            Else
                rbnDivision.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The report is built only here, by viewReport. Every other handler can only hide the viewer.
    ''' </summary>
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            viewReport()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A user pick in CboStudent decides whether the gender group is usable, then refreshes the
    ''' grade options.
    ''' </summary>
    Private Sub CboStudent_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboStudent.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "CboStudent" Then
                    Cursor = Cursors.WaitCursor
                    ' GrpGender is enabled first and then disabled unless SelectedValue is -9999
                    ' or -99999. For example, a value of 42 disables it, and -9999 leaves it
                    ' enabled.
                    Me.GrpGender.Enabled = True
                    If Not Me.CboStudent Is Nothing Then
                        If CboStudent.SelectedValue <> -9999L And CboStudent.SelectedValue <> -99999L Then
                            GrpGender.Enabled = False
                        End If
                    End If
                    ShowGradeOption()
                    Me.rvGradeCountRpt.Visible = False
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The wait cursor is set before the ActiveControl check, so it is set and reset even when the
    ''' change came from code.
    ''' </summary>
    Private Sub CboDivison_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboDivison.SelectedIndexChanged
        Try
            Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "CboDivison" Then
                    ' Division grouping is offered only for -9999. Any other value, when Division
                    ' is checked, unchecks Division and forces Course, so a hidden, disabled
                    ' Division is never left selected.
                    If Me.CboDivison.SelectedValue = -9999L Then
                        Me.rbnDivision.Enabled = True
                    Else
                        Me.rbnDivision.Enabled = False
                        If Me.rbnDivision.Checked Then
                            ' These assignments raise rbnDivision_CheckedChanged and
                            ' rbnCourse_CheckedChanged, which restyle both fonts and disable
                            ' student picking, before fillStudents runs below.
                            Me.rbnDivision.Checked = False
                            Me.rbnCourse.Checked = True
                        End If
                    End If
                    ' The student list is refilled after the Division adjustment, so it reflects
                    ' the grouping that is now in force.
                    fillStudents()
                    Me.rvGradeCountRpt.Visible = False
                End If
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' gSelectReturnId is read after showStudents returns. A value of -1 skips loading. Any other
    ''' id, for example 57, is stored in strSelCont as "57" and passed to loadStudents.
    ''' </summary>
    Private Sub btnSelStudent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelStudent.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Call showStudents()
            If (gSelectReturnId <> -1) Then
                strSelCont = CStr(gSelectReturnId)
                loadStudents(strSelCont)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The button toggles the panel. If the panel is open, it closes, Grpmain is re-enabled and
    ''' nothing else runs. If it is closed, the viewer is hidden, the panel opens, Grpmain is
    ''' disabled, and the radio matching the button's current text is checked and focused. For
    ''' example, text "&gt;=" selects rbngradeGreater. The radio handlers keep the text in step with
    ''' the checked radio, so that radio is usually already checked and its handler does not fire to
    ''' close the panel again.
    ''' </summary>
    Private Sub BtnGradeno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGradeno.Click
        If pnlgradeno.Visible = True Then pnlgradeno.Visible = False : Me.Grpmain.Enabled = True : Return
        Me.rvGradeCountRpt.Visible = False : pnlgradeno.Visible = True : Me.Grpmain.Enabled = False
        If BtnGradeno.Text = "=" Then
            rbngradeAll.Checked = True
            rbngradeAll.Focus()
        ElseIf BtnGradeno.Text = "<=" Then
            rbngradeLesser.Checked = True
            rbngradeLesser.Focus()
        ElseIf BtnGradeno.Text = ">=" Then
            rbngradeGreater.Checked = True
            rbngradeGreater.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Choosing a comparison writes its symbol onto BtnGradeno, closes the panel and re-enables
    ''' Grpmain. That text is what BtnGradeno_Click reads to pre-select the radio next time.
    ''' Unchecking only restyles the font.
    ''' </summary>
    Private Sub rbngradeAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbngradeAll.CheckedChanged
        If rbngradeAll.Checked = True Then
            rbngradeAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            BtnGradeno.Text = "="
            Me.pnlgradeno.Visible = False
            Me.Grpmain.Enabled = True
            Me.rvGradeCountRpt.Visible = False
        Else
            rbngradeAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as rbngradeAll, storing "&gt;=" on the button.
    ''' </summary>
    Private Sub rbngradeGreater_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbngradeGreater.CheckedChanged
        If rbngradeGreater.Checked = True Then
            rbngradeGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            BtnGradeno.Text = ">="
            Me.pnlgradeno.Visible = False
            Me.Grpmain.Enabled = True
            Me.rvGradeCountRpt.Visible = False
        Else
            rbngradeGreater.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as rbngradeAll, storing "&lt;=" on the button.
    ''' </summary>
    Private Sub rbngradeLesser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbngradeLesser.CheckedChanged
        If rbngradeLesser.Checked = True Then
            rbngradeLesser.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            BtnGradeno.Text = "<="
            Me.pnlgradeno.Visible = False
            Me.Grpmain.Enabled = True
            Me.rvGradeCountRpt.Visible = False
        Else
            rbngradeLesser.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        End If
    End Sub

    ''' <summary>
    ''' A user pick in CboGrade updates the grade option area and hides the viewer. It touches no
    ''' other filter.
    ''' </summary>
    Private Sub CboGrade_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboGrade.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "CboGrade" Then
                    ShowGradeOption()
                    Me.rvGradeCountRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The student list is refilled only when a gender option becomes checked. The handler of the
    ''' option being unchecked only restyles its font, so one switch refills the list once.
    ''' </summary>
    Private Sub rbnMale_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnMale.CheckedChanged
        Try
            If rbnMale.Checked = True Then
                rbnMale.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
                fillStudents()
                Me.rvGradeCountRpt.Visible = False
            Else
                rbnMale.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Any edit to the grade number makes a shown report out of date, so the viewer is hidden.
    ''' </summary>
    Private Sub txtGradeNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGradeNo.TextChanged
        Me.rvGradeCountRpt.Visible = False
    End Sub

    ''' <summary>
    ''' Same as rbnMale: the list is refilled once, from the newly checked option.
    ''' </summary>
    Private Sub rbnFemale_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnFemale.CheckedChanged
        Try
            If rbnFemale.Checked = True Then
                rbnFemale.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
                fillStudents()
                Me.rvGradeCountRpt.Visible = False
            Else
                rbnFemale.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The comparison options hide the viewer on both check and uncheck, but they refresh no other
    ''' controls.
    ''' </summary>
    Private Sub rbnEqual_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnEqual.CheckedChanged
        If rbnEqual.Checked = True Then
            rbnEqual.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Else
            rbnEqual.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        End If
        Me.rvGradeCountRpt.Visible = False
    End Sub

    Private Sub rbnGreaterE_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnGreaterE.CheckedChanged
        If rbnGreaterE.Checked = True Then
            rbnGreaterE.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Else
            rbnGreaterE.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        End If
        Me.rvGradeCountRpt.Visible = False
    End Sub

    Private Sub rbnLesserE_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnLesserE.CheckedChanged
        If rbnLesserE.Checked = True Then
            rbnLesserE.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Else
            rbnLesserE.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
        End If
        Me.rvGradeCountRpt.Visible = False
    End Sub

    ''' <summary>
    ''' The assessment type affects only the promotion check, and only when the user changes it.
    ''' </summary>
    Private Sub CboAssessType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboAssessType.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "CboAssessType" Then
                    SetPromotionCheck()
                    Me.rvGradeCountRpt.Visible = False
                End If
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same as the gender options: the newly checked option hides the viewer and refills the
    ''' student list.
    ''' </summary>
    Private Sub rbnAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnAll.CheckedChanged
        Try
            If rbnAll.Checked = True Then
                rbnAll.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
                Me.rvGradeCountRpt.Visible = False
                fillStudents()
            Else
                rbnAll.Font = New System.Drawing.Font(" Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Each keypress is passed, with the text box and fixed arguments, to PercentageTextBox. The
    ''' viewer is then hidden whatever that call did with the key.
    ''' </summary>
    Private Sub txtGradeNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGradeNo.KeyPress
        PercentageTextBox(CType(sender, System.Windows.Forms.TextBox), True, e, 2, False)
        Me.rvGradeCountRpt.Visible = False
    End Sub

    ''' <summary>
    ''' Escape closes the comparison panel the same way a second BtnGradeno click does, and leaves
    ''' the chosen comparison unchanged. The form receives keys pressed on its child controls only
    ''' if its KeyPreview is on.
    ''' </summary>
    Private Sub FrmGradeCountRpt_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape And pnlgradeno.Visible = True Then
            pnlgradeno.Visible = False
            Grpmain.Enabled = True
        End If
    End Sub

    Private Sub ChkPromotionBased_CheckedChanged(sender As Object, e As EventArgs) Handles ChkPromotionBased.CheckedChanged
        Me.rvGradeCountRpt.Visible = False
    End Sub

    ''' <summary>
    ''' Enter moves focus forward along a fixed chain: grade number to rbnAssess, each gender option
    ''' to ChkPromotionBased, and ChkPromotionBased to btnView.
    ''' </summary>
    Private Sub txtGradeNo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtGradeNo.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnAssess.Focus()
        End If
    End Sub

    Private Sub rbnAll_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnAll.KeyDown
        If e.KeyValue = Keys.Enter Then
            ChkPromotionBased.Focus()
        End If
    End Sub

    Private Sub rbnMale_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnMale.KeyDown
        If e.KeyValue = Keys.Enter Then
            ChkPromotionBased.Focus()
        End If
    End Sub

    Private Sub rbnFemale_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnFemale.KeyDown
        If e.KeyValue = Keys.Enter Then
            ChkPromotionBased.Focus()
        End If
    End Sub

    ''' <summary>
    ''' This ends the Enter chain: pressing Enter on the promotion check focuses btnView, and a
    ''' further Enter there lets the user click View.
    ''' </summary>
    Private Sub ChkPromotionBased_KeyDown(sender As Object, e As KeyEventArgs) Handles ChkPromotionBased.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

#End Region

End Class
