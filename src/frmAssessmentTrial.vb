' Maintains trial records in USATrialMaster, each optionally linked to an assessment type from
' USAAssessmentMaster, through a name text box, an assessment combo and a grid listing every
' trial. refreshForm puts the form in new mode and reloads the grid and combo. A trial enters edit
' mode either from the grid (double-click or Enter, via loadTrialName) or from the shared select
' dialog (btnEdit_Click, selectTrial, loadTrialdetails). The fields trialId and editmode are the
' shared state: save and delete use them to choose between insert and update and to pick the
' target row. After a save or delete, MainMenu is notified and the form refreshed, and trials with
' ids from 1 to 100 are refused for change and deletion.
Imports System.Data.OleDb
Public Class frmAssessmentTrial
    ''' <summary>
    ''' Column indexes into gvAssessmentTrial. They must match the header order given in initGrid:
    ''' TrialId, AssessmentId, Sl.No., Assessment, Assessment Type.
    ''' </summary>
    Const cxTrialId As Byte = 0
    Const cxSlno As Byte = 2
    Const cxTrial As Byte = 3

    Const cxAssessmentId As Byte = 1
    Const cxAssessment As Byte = 4
    ''' <summary>
    ''' Id of the trial being edited, or -1 after refreshForm, which isValidSave treats as a new
    ''' record.
    ''' </summary>
    Dim trialId As Long
    ''' <summary>
    ''' Set only by loadTrialName, where Nothing (zero) marks a grid row whose trial has no
    ''' assessment type.
    ''' </summary>
    Dim AssessmentId As Long
    Dim editmode As Boolean
    ''' <summary>
    ''' Passed as the key to changeMode and isActionAvailable, so it decides the caption and which
    ''' buttons the user's permissions enable.
    ''' </summary>
    Dim cnstFormCaption As String = "Assessment"
    ''' <summary>
    ''' The grid is pre-filled with this many blank rows, so it looks full even when there are few
    ''' trials.
    ''' </summary>
    Const cnstGridMinRows As Byte = 25

    ''' <summary>
    ''' initForm must run before refreshForm, because fillGrid writes into the columns that initGrid
    ''' creates.
    ''' </summary>
    Private Sub init()
        txtTrial.Focus()
        initForm()
        refreshForm()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)
        initGrid()
    End Sub
    Private Sub initGrid()
        uDgdfillHeader(gvAssessmentTrial, {"TrialId", "AssessmentId", "Sl.No.", "Assessment ", "Assessment Type"})
        uDgdSetColumnWidthAuto(gvAssessmentTrial, {0, 0, 1, 5, 5})
        udgdColumnAlign(gvAssessmentTrial, DataGridViewContentAlignment.MiddleLeft, {cxTrial, cxAssessment})
        udgdColumnAlign(gvAssessmentTrial, DataGridViewContentAlignment.MiddleCenter, {cxSlno})
        udgdColumnNotSortable(gvAssessmentTrial, {cxSlno, cxTrial, cxAssessment})
        With gvAssessmentTrial
            ' The trial name column takes whatever width the other columns leave.
            .Columns(cxTrial).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Columns(cxTrialId).ReadOnly = True
            .Columns(cxSlno).ReadOnly = True
            .Columns(cxTrial).ReadOnly = True
            .Columns(cxAssessment).ReadOnly = True

        End With
    End Sub
    ''' <summary>
    ''' Resets to new mode. The combo is re-enabled because loading a trial already used in
    ''' USACourseSubjectTrial may have locked it.
    ''' </summary>
    Private Sub refreshForm()
        trialId = -1
        fillGrid()
        fillAssessment()
        editmode = changeMode(Me, cnstFormCaption, False)
        uTxtClear({txtTrial})
        cboAssessment.Enabled = True
        txtTrial.Select()
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub
    ''' <summary>
    ''' Clearing DataSource first detaches the previous binding before the list is refilled with
    ''' AssessmentShort text and AssessmentId values.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        ucboFillBySort("AssessmentId", "AssessmentShort", "USAAssessmentMaster ", cboAssessment, conSchool, False, , True, , , "2", "Asc")

    End Sub
    Private Sub fillGrid()
        Dim dt As New DataTable
        ' The RIGHT JOIN keeps trials with no matching assessment, and those rows carry DBNull
        ' AssessmentId and AssessmentShort, which loadTrialName and the paint handlers test for.
        ' Ordering by assessment name puts the trials of one assessment in adjacent rows, and
        ' CellPainting merges those repeated cells. The Slno column is only a placeholder; the
        ' loop numbers the rows itself.
        Dim strSqlString As String = "SELECT '' AS Slno, USAAssessmentMaster.AssessmentId, USAAssessmentMaster.AssessmentShort, USATrialMaster.TrialId, USATrialMaster.TrialName
                    FROM USAAssessmentMaster RIGHT JOIN USATrialMaster ON USAAssessmentMaster.AssessmentId = USATrialMaster.AssessmentId
                    ORDER BY  USAAssessmentMaster.AssessmentName,USATrialMaster.TrialName"
        dt = getDataTable(strSqlString)
        With gvAssessmentTrial
            Dim slno As Integer
            .Rows.Clear()
            ' Blank padding rows leave their cells Nothing, and loadTrialName relies on that when
            ' such a row is clicked.
            .Rows.Add(cnstGridMinRows)
            For i As Integer = 0 To dt.Rows.Count - 1
                ' Rows are added only past the padding. For example, 30 records fill the 25 blank
                ' rows and then add 5 more, while 10 records leave rows 10 to 24 empty.
                If i >= .Rows.Count Then
                    .Rows.Add()
                End If
                slno = i + 1
                .Rows(i).Cells(cxSlno).Value = slno
                .Rows(i).Cells(cxTrialId).Value = dt.Rows(i)("TrialId")
                .Rows(i).Cells(cxTrial).Value = dt.Rows(i)("TrialName")
                .Rows(i).Cells(cxAssessmentId).Value = dt.Rows(i)("AssessmentId")
                .Rows(i).Cells(cxAssessment).Value = dt.Rows(i)("AssessmentShort")
            Next
        End With
    End Sub
    ''' <summary>
    ''' The checks run in order and the first failure shows its message and returns False. condition
    ''' comes from btnSave_Click and, in edit mode, excludes the trial itself.
    ''' </summary>
    Private Function isValidSave(ByVal condition As String) As Boolean
        If String.IsNullOrWhiteSpace(txtTrial.Text) Then
            uMsgE("Enter Assessment ")
            txtTrial.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999L Then
            cboAssessment.Select()
            uMsgE("Select Assessment Type")
            Return False
        ElseIf isExistingRecord("USATrialMaster", condition) Then
            uMsgExists("Assessment ")
            txtTrial.Clear()
            txtTrial.Focus()
            Return False
        ElseIf 100 >= trialId And trialId <> -1 Then
            uMsgE("Modification is not possible for predefined Assessment")
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' New mode takes a fresh id from getNewUnreservedId. Edit mode updates the row keyed by
    ''' trialId and leaves TrialId unchanged.
    ''' </summary>
    Private Sub save()
        Dim htTrial As New Hashtable
        If editmode = False Then
            htTrial.Add("TrialId", getNewUnreservedId("TrialId", "USATrialMaster", conSchool))
            htTrial.Add("TrialName", strSQL(txtTrial.Text))
            htTrial.Add("AssessmentId", cboAssessment.SelectedValue)
            saveRecords("USATrialMaster", htTrial, , conSchool)
        Else
            htTrial.Add("TrialName", strSQL(txtTrial.Text))
            htTrial.Add("AssessmentId", cboAssessment.SelectedValue)
            saveRecords("USATrialMaster", htTrial, "TrialId=" & trialId, conSchool)
        End If
    End Sub
    ''' <summary>
    ''' Configures the shared frmSelect dialog with the same join and ordering as the grid, showing
    ''' name and assessment type and placed over this form. The caller reads the chosen id from
    ''' gSelectReturnId.
    ''' </summary>
    Private Sub selectTrial()
        With frmSelect
            .LoadSelectDet("USATrialMaster.TrialId", "USATrialMaster.TrialName", " USAAssessmentMaster.AssessmentShort", "USAAssessmentMaster.AssessmentId", "''", "''", "''", "''", "''", "''", "''")
            .currTable = " USAAssessmentMaster RIGHT JOIN USATrialMaster ON USAAssessmentMaster.AssessmentId = USATrialMaster.AssessmentId"
            .currOrderBy = "AssessmentName,TrialName"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 10
            .currTop = Me.Location.Y + 90
            .currConn = conSchool
            .currWhere = "1=1 "
            .currFormHW(gvAssessmentTrial.Height, gvAssessmentTrial.Width)
            .currCapName1 = "Assessment"
            .currCapName2 = "Assessment Type"
            .currColWidth(3, 3, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 2
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' refreshForm runs first, so an id with no matching row leaves the form in clean new mode.
    ''' </summary>
    Private Sub loadTrialdetails(ByVal Id As Long)
        Dim strSqlString As String
        Dim dt As New DataTable
        refreshForm()
        strSqlString = "select AssessmentId,TrialName from USATrialMaster where TrialId=" & Id
        dt = getDataTable(strSqlString)
        If dt.Rows.Count > 0 Then
            editmode = changeMode(Me, cnstFormCaption, True)
            ' With no assessment, the combo keeps the selection fillAssessment gave it.
            If IsDBNull(dt.Rows(0)("AssessmentId")) Then
                txtTrial.Text = dt.Rows(0)("TrialName")
            Else
                cboAssessment.SelectedValue = dt.Rows(0)("AssessmentId")
                txtTrial.Text = dt.Rows(0)("TrialName")
            End If
            ' A trial already used in USACourseSubjectTrial has its assessment type locked, unless
            ' it has none yet and still needs one.
            strSqlString = " Select trialId FROM USACourseSubjectTrial WHERE (TrialId = " & Id & ")"
            dt = getDataTable(strSqlString)
            If dt.Rows.Count > 0 Then
                If cboAssessment.SelectedValue = -99999L Then
                    cboAssessment.Enabled = True
                Else
                    cboAssessment.Enabled = False
                End If
            Else
                cboAssessment.Enabled = True
            End If
            ' Set after refreshForm has reset trialId to -1. btnEdit_Click passes gSelectReturnId
            ' as Id, so both hold the same value.
            trialId = gSelectReturnId
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub
    ''' <summary>
    ''' Deletion needs a loaded trial (edit mode) and an id above the predefined range of 100.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If editmode = False Then
            uMsgE("Deletion is not possible in New mode")
            Return False
        ElseIf 100 >= trialId Then
            uMsgE("Deletion is not possible for predefined  Assessment")
            Return False
        Else
            Return True
        End If
    End Function
    Private Sub delete()
        deleteRecords("USATrialMaster", "TrialId=" & trialId)
    End Sub
    ''' <summary>
    ''' Reads the selection straight from the grid instead of querying USATrialMaster again. A blank
    ''' padding row has a Nothing TrialId, which becomes 0, so it falls through to refreshForm and
    ''' cancels the edit mode set just above.
    ''' </summary>
    Private Sub loadTrialName()
        Dim strSqlString As String
        Dim dt As New DataTable
        editmode = changeMode(Me, cnstFormCaption, True)
        trialId = gvAssessmentTrial.CurrentRow.Cells(cxTrialId).Value
        If trialId > 0 Then
            txtTrial.Text = gvAssessmentTrial.CurrentRow.Cells(cxTrial).Value
            ' Zero (Nothing) stays as the marker for "no assessment", and the usage check below
            ' tests it.
            AssessmentId = Nothing
            If IsDBNull(gvAssessmentTrial.CurrentRow.Cells(cxAssessmentId).Value) Then
                cboAssessment.SelectedValue = -99999
            Else
                AssessmentId = gvAssessmentTrial.CurrentRow.Cells(cxAssessmentId).Value
                cboAssessment.SelectedValue = gvAssessmentTrial.CurrentRow.Cells(cxAssessmentId).Value
            End If
            ' Same lock rule as loadTrialdetails: a trial used in USACourseSubjectTrial keeps its
            ' assessment type unless it has none.
            strSqlString = " Select trialId FROM USACourseSubjectTrial WHERE (TrialId = " & trialId & ")"
            dt = getDataTable(strSqlString)
            If dt.Rows.Count > 0 Then
                If AssessmentId = Nothing Then
                    cboAssessment.Enabled = True
                Else
                    cboAssessment.Enabled = False
                End If
            Else
                cboAssessment.Enabled = True
            End If
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
            txtTrial.Focus()
        Else
            refreshForm()
        End If
    End Sub

#Region "event procedures"
    Private Sub frmAssessmentTrial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            init()
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")

        End Try
    End Sub
    ''' <summary>
    ''' Reacts only when the user is on the combo, so changes made by fillAssessment or the load
    ''' routines don't move focus or clear the name.
    ''' </summary>
    Private Sub cboAssessment_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then
                Exit Sub

            ElseIf Me.ActiveControl.Name = "cboAssessment" Then
                If cboAssessment.SelectedValue <> Nothing Then
                    If trialId > 0 Then
                        txtTrial.Focus()
                    ElseIf editmode = False Then
                        cboAssessment.Focus()
                    Else
                        txtTrial.Text = ""
                        txtTrial.Focus()
                    End If
                Else
                    cboAssessment.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim condition As String
            ' In edit mode the trial's own id is excluded, so saving an unchanged name is not
            ' flagged as a duplicate.
            If editmode = True Then
                condition = "TrialName=" & strSQL(txtTrial.Text) & " AND TrialId<>" & trialId
            Else
                condition = "TrialName=" & strSQL(txtTrial.Text)
            End If
            If isValidSave(condition) Then
                Cursor = Cursors.WaitCursor
                save()
                ' Tells other open forms that the trial list changed.
                MainMenu.notify("<TRIALASSESSMENT>")
                refreshForm()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")

        End Try
    End Sub
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        selectTrial()
        ' -1 means the dialog was closed without a choice.
        If gSelectReturnId <> -1 Then
            loadTrialdetails(gSelectReturnId)
            txtTrial.Focus()
        End If

    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            If isValidDelete() Then
                If uMsgBoxDelete(cnstFormCaption, "Assessment ") Then
                    Cursor = Cursors.WaitCursor
                    delete()
                    refreshForm()
                    txtTrial.Focus()
                    MainMenu.notify("<TRIALASSESSMENT>")
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Assessment ")

        End Try
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")

        End Try
    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try
    End Sub

    Private Sub gvAssessmentTrial_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gvAssessmentTrial.CellDoubleClick
        Try
            loadTrialName()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try
    End Sub

    ''' <summary>
    ''' Paints the assessment column as merged runs. A bottom border is drawn only when the next row
    ''' holds a different value, is blank, or this is the last row, and the text is drawn only on
    ''' the first row of a run. For example, if rows 3 to 5 all show the same type, row 3 shows the
    ''' text, rows 3 and 4 get no bottom line, and row 5 gets one if row 6 differs.
    ''' </summary>
    Private Sub gvAssessmentTrial_CellPainting(sender As System.Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles gvAssessmentTrial.CellPainting
        If e.ColumnIndex = cxAssessment AndAlso e.RowIndex <> -1 Then
            Using gridBrush As System.Drawing.Brush = New System.Drawing.SolidBrush(Me.gvAssessmentTrial.GridColor), backColorBrush As System.Drawing.Brush = New System.Drawing.SolidBrush(e.CellStyle.BackColor)
                Using gridLinePen As System.Drawing.Pen = New System.Drawing.Pen(gridBrush)
                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)
                    If e.RowIndex <> (gvAssessmentTrial.Rows.Count - 1) Then
                        ' A Nothing value below means a blank padding row, so the run ends here.
                        If Not Me.gvAssessmentTrial.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value Is Nothing Then
                            If e.RowIndex < (Me.gvAssessmentTrial.Rows.Count - 1) _
                                AndAlso Me.gvAssessmentTrial.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                            End If
                        Else
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If
                    Else
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                    End If
                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)
                    If Not e.Value Is Nothing Then
                        ' This branch is empty on purpose: a value that repeats the row above is
                        ' left undrawn so the run reads as one cell.
                        If e.RowIndex > 0 AndAlso Me.gvAssessmentTrial.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() = e.Value.ToString() Then
                        ElseIf Not IsDBNull(e.Value) Then
                            e.Graphics.DrawString(e.Value, e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                        End If
                    End If
                    ' Stops the grid's default painting, which would redraw the text and borders
                    ' being merged here.
                    e.Handled = True
                End Using
            End Using
        End If
    End Sub

    Private Sub gvAssessmentTrial_CellFormatting(sender As System.Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles gvAssessmentTrial.CellFormatting
        ' Even rows are white and odd rows light grey. In the assessment column only DBNull cells
        ' get the stripe; other values keep the default back colour, so a merged run is not
        ' striped row by row.
        If e.ColumnIndex = cxAssessment Then  'condition added to reset backgroud color 

            With gvAssessmentTrial
                If IsDBNull(e.Value) Then
                    If e.RowIndex Mod 2 = 0 Then
                        e.CellStyle.BackColor = Color.White
                    Else
                        e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
                    End If
                End If
            End With
        Else
            With gvAssessmentTrial
                If e.RowIndex Mod 2 = 0 Then
                    e.CellStyle.BackColor = Color.White
                Else
                    e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
                End If

            End With
        End If
    End Sub
    ''' <summary>
    ''' Enter moves focus from txtTrial to cboAssessment and then to btnSave.
    ''' </summary>
    Private Sub cboAssessment_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter on a grid row loads it just as a double-click does.
    ''' </summary>
    Private Sub gvAssessmentTrial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gvAssessmentTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                loadTrialName()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
End Class
