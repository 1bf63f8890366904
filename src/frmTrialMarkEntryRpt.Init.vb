Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

    ' The members the other pieces call that none of them held, written from their callers and from
    ' the sibling report frmToolRpt.

    Private Sub init()
        ' refreshForm comes last because it clears rows of dsCustom.Tables(0) and dt, so those
        ' tables must already exist when it runs.
        showTitleIcon(Me)
        customok()
        dtSMSColAdd()
        dsColAdd()
        refreshForm()
    End Sub

    Private Sub refreshForm()
        initCombo()
        initGrid()
        refreshGrid()
        dsCustom.Tables(0).Rows.Clear()
        pnlCustom.Visible = False
        tbSendSms.Visible = False
        chkSelectAll.Visible = False
        btnPrint.Enabled = False
        ShowHeaders = False
        dt.Clear()
        ' The box is checked only when the saved setting equals 1, the value saveForm_Settings
        ' stores when admission numbers are shown.
        chkAdmission.Checked = (getFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", conReg, Nothing) = 1)
        chkGrade.Checked = False
        ' Actual mark is the default, which viewPrint maps to ConvertToWeight 2 and "A".
        rbnActualMark.Checked = True
        smsTabRefresh()
        cboCourse.Select()
    End Sub

    Private Sub initGrid()
        dgvTrialMarkEntryRpt.Rows.Clear()
        dgvTrialMarkEntryRpt.Columns.Clear()
        Dim col As New DataGridViewCheckBoxColumn
        ' The checkbox column is placed at cxCheckBox before the named headers are filled in.
        dgvTrialMarkEntryRpt.Columns.Insert(cxCheckBox, col)
        col.HeaderText = ""
        uDgdfillHeader(dgvTrialMarkEntryRpt, "TrialEntryId", "Cl No.", "Admn No.", "Name")
        uDgdSetColumnWidthAuto(dgvTrialMarkEntryRpt, 0, 0, 1, 2, 9)
        udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, cxName)
        udgdColumnNotSortable(dgvTrialMarkEntryRpt, cxClassNo, cxAdmissionNo, cxName)
        dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Bold)
        dgvTrialMarkEntryRpt.ColumnHeadersHeight = 25
    End Sub

    Private Sub refreshGrid()
        dgvTrialMarkEntryRpt.Rows.Clear()
        ' Columns are indexed below, so initGrid must have run before this; the 25 blank rows give
        ' the grid an empty look until View fills it.
        dgvTrialMarkEntryRpt.Rows.Add(25)
        dgvTrialMarkEntryRpt.Columns(cxCheckBox).Visible = False
        dgvTrialMarkEntryRpt.Columns(cxTrailEnryId).Visible = False
        dgvTrialMarkEntryRpt.ClearSelection()
    End Sub

    ''' <summary>
    ''' Puts the ids the combo stands for into its Tag: every listed id for All (-9999), the ids
    ''' chosen in the custom list for Custom (-9998), else the selected id.
    ''' </summary>
    Private Sub getDivisionId()
        CboDivison.Tag = ListedIds(CboDivison, customDivisionId)
    End Sub

    Private Function getSubjectId() As Integer
        cboSubject.Tag = ListedIds(cboSubject, customCourseId)
    End Function

    Private Function getAssementId() As Integer
        cboAssessment.Tag = ListedIds(cboAssessment, customAssessId)
    End Function

    Private Sub getTrialId()
        cboTrial.Tag = ListedIds(cboTrial, customTrialId)
    End Sub

    Private Function ListedIds(ByVal cbo As ComboBox, ByVal customIds As String) As String
        ListedIds = ""
        ' For All, every Id of at least 0 is joined, so the negative rows are skipped. Example:
        ' items -9999, -9998, 4, 7 give "4,7". With no such rows the result is "", which breaks
        ' the In(...) queries that read Tag.
        If cbo.SelectedValue = -9999 Then
            For i As Integer = 0 To cbo.Items.Count - 1
                Dim rowview As DataRowView = CType(cbo.Items(i), DataRowView)
                If rowview("Id") >= 0 Then ListedIds &= IIf(ListedIds = "", "", ",") & rowview("Id").ToString
            Next
        ElseIf cbo.SelectedValue = -9998 Then
            ListedIds = customIds
        Else
            ' A single selection becomes its id as text.
            ListedIds = cbo.SelectedValue
        End If
    End Function

    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        ' Everything else is locked while the panel is open; a normal division choice re-enables
        ' the same controls.
        uEnableControls(False, dgvTrialMarkEntryRpt, cboCourse, CboDivison, cboSubject, cboAssessment, cboTerm, cboTrial, chkAdmission, chkGrade, chkSelectAll, btnView, btnSMS, btnPrint, chkMarkOnly, cboPart, rbnConToWeightage, rbnConvertToMaxMark, rbnActualMark, chkPromotion, lblConvertMaxMark)
        ' The combo's coordinates are inside grpbxAssessment, so the group box offset is added to
        ' put the panel just below the combo.
        pnlCustom.Location = New Point(cbo.Left + grpbxAssessment.Left, cbo.Top + cbo.Height + grpbxAssessment.Top)
        pnlCustom.BringToFront()
        pnlCustom.Focus()
    End Sub

End Class
