' Event handlers and two database helpers for a Windows Forms screen that edits a grid of marks
' for one selection of course, division, part, subject, option, assessment, term and trial. The
' selection combos form a cascade. Changing a higher combo refills the lists beneath it and resets
' the entry area through initSet, while lower combos only load the next level. View validates the
' selection and rebuilds the grid. Refresh and Close offer to save first when flagDelete is 1 and
' valueChanged is True. UpdtUploadMark runs inside the caller's OleDbTransaction, and
' isSubSubjectSettingsDone queries on conSchool without a transaction.
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing.Printing
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Sets UploadStatus to "N" on USAUploadMark rows that match the current division, course
    ''' subject, term and trial, and have no sub-subject. It first probes whether any such rows
    ''' carry a ToolId, and that decides whether the Tool list may narrow the update. Both the probe
    ''' and the update run on tranObj, so they commit or roll back with the caller's other writes.
    ''' </summary>
    Private Sub UpdtUploadMark(ByVal tranObj As OleDbTransaction, Optional ByVal Tool As String = "")
        Dim dTbl As System.Data.DataTable
        Dim sqlSelectSQL As OleDbCommand
        Dim sSQL As String
        Dim sSQLUpdt As String
        ' The base filter limits every query here to subject-level rows, meaning those whose
        ' SubSubjectId is null.
        Dim strChkOptionNull As String = " AND USAUploadMark.SubSubjectId Is Null "
        sqlSelectSQL = New OleDbCommand

        ' The option combo holding -99999 adds no SubjectId condition. Any other value, for
        ' example 12, appends "AND ((USAUploadMark.SubjectId)= 12)".
        If cboOption.SelectedValue <> -99999 Then
            strChkOptionNull = strChkOptionNull & " AND ((USAUploadMark.SubjectId)= " & cboOption.SelectedValue & ")"
        End If

        ' The probe adds "ToolId Is Not Null", so dTbl has rows only when tool-level upload rows
        ' exist for this selection.
        sSQL = "select * from USAUploadMark" _
                               & " WHERE (((USAUploadMark.DivisionId)=" & cboDivision.SelectedValue _
                               & ") AND ((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue _
                               & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue _
                               & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") " & strChkOptionNull & " And (ToolId Is Not Null))"
        dTbl = getDataTable(sSQL, conSchool, tranObj)

        ' This resets the filter to its base text before the update branches rebuild it. Without
        ' the reset, the SubjectId condition from the probe would be appended a second time.
        strChkOptionNull = " AND USAUploadMark.SubSubjectId Is Null "
        ' When tool-level rows exist, the update can be narrowed to the given tools. When none
        ' exist, Tool is ignored and every matching subject-level row is reset.
        If dTbl.Rows.Count > 0 Then
            If cboOption.SelectedValue <> -99999 Then
                strChkOptionNull = strChkOptionNull & " AND ((USAUploadMark.SubjectId)= " & cboOption.SelectedValue & ")"
            End If
            ' Tool is inserted verbatim into an IN list, so callers pass comma-separated ids. For
            ' example, "3,5" yields "AND ToolId IN (3,5)". An empty Tool leaves all tools in
            ' scope.
            If Tool <> "" Then
                strChkOptionNull = strChkOptionNull + " AND ToolId IN (" + Tool + ")"
            End If
            ' The status value is built as a double-quoted literal inside the SQL text, giving
            ' UploadStatus = "N".
            sSQLUpdt = "UPDATE USAUploadMark SET USAUploadMark.UploadStatus = """ + "N" + """ WHERE (((USAUploadMark.DivisionId)=" & cboDivision.SelectedValue _
                             & ") AND ((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue _
                             & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue _
                             & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") " & strChkOptionNull & ")"
        Else
            If cboOption.SelectedValue <> -99999 Then
                strChkOptionNull = strChkOptionNull & " AND ((USAUploadMark.SubjectId)= " & cboOption.SelectedValue & ")"
            End If

            sSQLUpdt = "UPDATE USAUploadMark SET USAUploadMark.UploadStatus = """ + "N" + """ WHERE (((USAUploadMark.DivisionId)=" & cboDivision.SelectedValue _
                           & ") AND ((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue _
                           & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue _
                           & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") " & strChkOptionNull & ")"
        End If

        ' Only the UPDATE is executed, on the same connection and transaction as the probe. Any
        ' OleDb error propagates to the caller, which owns the transaction.
        sqlSelectSQL = New OleDbCommand(sSQLUpdt, conSchool, tranObj)
        sqlSelectSQL.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Reports whether sub-subject mark entry rows exist for the selected division, subject, term,
    ''' assessment, trial and part. The join runs from the course subject down to the sub-subject
    ''' entry header, its entered-by rows and its detail rows, so a header alone does not count.
    ''' </summary>
    Private Function isSubSubjectSettingsDone() As Boolean
        Dim iSubSubjectCriteriaFlag As Integer = 0
        Dim strSQL As String = "SELECT 1
                    FROM USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN ((USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
                    WHERE (((USASubSubjectTrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubject.CoursePartId)=" & cboPart.SelectedValue & "))"

        ' ExecuteScalar returns the first column of the first row, which is 1 whenever any joined
        ' row exists. In that case the result is True, and otherwise False.
        If New OleDbCommand(strSQL, conSchool).ExecuteScalar() = 1 Then
            iSubSubjectCriteriaFlag = 1
            Return True
        Else
            If iSubSubjectCriteriaFlag = 0 Then
                Return False
            End If
        End If

    End Function

    Private Sub frmCriteriaMarkEntry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' init runs before the permission checks so that the controls exist and are filled
            ' before Save and Delete are enabled or disabled by isActionAvailable for this form's
            ' caption.
            init()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A course change invalidates every dependent list, so all of them are refilled from division
    ''' down to tool. The entry area is then reset and the maximum mark is cleared.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Work is done only when the combo raising the event is the active control. Selections
            ' changed by another handler's fill calls, made while focus is elsewhere, therefore do
            ' not start a second cascade.
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        fillDivision()
                        fillPart()
                        fillSubject()
                        fillOptionSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        fillTool()
                        initSet()
                        uTxtClear(txtMaxMark)
                        cboCourse.Focus()
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A part change refills from subject downward. The division list is kept because it depends
    ''' only on the course.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboPart" Then
                    If cboPart.SelectedValue <> Nothing Then
                        fillSubject()
                        fillOptionSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        fillTool()
                        initSet()
                        uTxtClear(txtMaxMark)
                        cboPart.Focus()
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A subject change refills only the option list, then resets and loads assessments through
    ''' existAssessmentId instead of refilling every lower combo.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then
                        fillOptionSubject()
                        initSet()
                        uTxtClear(txtMaxMark)
                        existAssessmentId()

                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                        cboSubject.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' An option change only resets the entry area. The maximum mark and the lower combos stay as
    ''' they are.
    ''' </summary>
    Private Sub cboOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOption.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboOption" Then
                    If cboOption.SelectedValue <> Nothing Then
                        initSet()
                        cboOption.Focus()
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' An assessment change resets the entry area and the maximum mark, then narrows terms through
    ''' existTerm.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboAssessment" Then
                    If cboAssessment.SelectedValue <> Nothing Then
                        initSet()
                        uTxtClear(txtMaxMark)
                        existTerm()
                        cboAssessment.Focus()
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A term change resets the entry area and the maximum mark, then narrows trials through
    ''' existTrial.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        initSet()
                        uTxtClear(txtMaxMark)
                        existTrial()
                        cboTerm.Focus()
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The trial is the last level, so it loads the maximum mark with getMaxMark instead of
    ''' clearing it. It then resets the entry area and loads tools through existTool.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    If cboTrial.SelectedValue <> Nothing Then
                        getMaxMark()
                        initSet()
                        existTool()
                        cboTrial.Focus()
                        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            If isValidView() = True Then
                ' The rows are cleared before viewDetails so the grid shows only the current
                ' selection. viewDetails is called with Nothing rather than a transaction.
                dgvCriteriaMarkEntry.Rows.Clear()
                viewDetails(Nothing)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' This KeyPress handler has no Handles clause, so it filters keys through decimalTextBox only
    ''' on controls it is attached to with AddHandler. The arguments, including 2, are passed
    ''' through unchanged.
    ''' </summary>
    Private Sub dgvTxbx_Decimal(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        decimalTextBox(sender, False, e, 2, False)
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            ' A prompt appears only when both flags are set. Otherwise the form refreshes
            ' immediately. Cancel leaves the form and its edits untouched.
            If flagDelete = 1 And valueChanged = True Then
                Dim intRslt As Integer
                Dim myButton As MessageBoxButtons = MessageBoxButtons.YesNoCancel
                Dim NewDialog As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?",
                cnstFormCaption, myButton, MessageBoxIcon.Question)
                intRslt = NewDialog
                If intRslt = System.Windows.Forms.DialogResult.Yes Then
                    btnSave.PerformClick()
                    ' PerformClick runs the save handler synchronously. The form refreshes if the
                    ' save succeeded or if isValidEntry(0) rejects the entry, and otherwise keeps
                    ' the unsaved edits on screen.
                    If saveSucceeded OrElse Not isValidEntry(0) Then refreshForm()
                ElseIf intRslt = System.Windows.Forms.DialogResult.No Then
                    refreshForm()
                End If
            Else
                refreshForm()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' This uses the same unsaved-changes rule as Refresh. Choosing Cancel leaves the form
            ' open.
            If flagDelete = 1 And valueChanged = True Then
                Dim intRslt As Integer
                Dim myButton As MessageBoxButtons = MessageBoxButtons.YesNoCancel
                Dim NewDialog As DialogResult = MessageBox.Show("Do you want to save the changes you have made ?",
                cnstFormCaption, myButton, MessageBoxIcon.Question)
                intRslt = NewDialog
                If intRslt = System.Windows.Forms.DialogResult.Yes Then
                    ' Choosing Yes closes the form after the save handler returns, whether or not
                    ' saveSucceeded was set.
                    btnSave.PerformClick()
                    Me.Close()
                ElseIf intRslt = System.Windows.Forms.DialogResult.No Then
                    ' valueChanged is cleared before Close, so the form no longer reports pending
                    ' edits once the user has chosen to discard them.
                    valueChanged = False
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' The cursor is restored in the Catch block as well, so an error during save or close
            ' does not leave the wait cursor showing.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvCriteriaMarkEntry_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvCriteriaMarkEntry.CellPainting

    End Sub

    ''' <summary>
    ''' Scrolling invalidates only the top band of the grid's display area, so that strip is
    ''' repainted at its new position without redrawing the whole grid.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_Scroll(sender As Object, e As ScrollEventArgs) Handles dgvCriteriaMarkEntry.Scroll
        Try
            Dim rectanglePaint As Rectangle = dgvCriteriaMarkEntry.DisplayRectangle

            ' The band is fixed at 60 pixels from the top of DisplayRectangle, regardless of the
            ' actual row heights.
            rectanglePaint.Height = 60
            dgvCriteriaMarkEntry.Invalidate(rectanglePaint)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A column resize repaints the same 60-pixel top band, so content drawn across columns follows
    ''' the new widths.
    ''' </summary>
    Private Sub dgvCriteriaMarkEntry_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvCriteriaMarkEntry.ColumnWidthChanged
        Try
            Dim rectanglePaint As Rectangle = dgvCriteriaMarkEntry.DisplayRectangle

            rectanglePaint.Height = 60
            dgvCriteriaMarkEntry.Invalidate(rectanglePaint)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

 End Class
