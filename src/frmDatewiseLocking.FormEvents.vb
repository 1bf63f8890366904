' Event handlers for a date-wise locking form, in which cascading combo boxes (user, course,
' division, assessment, term, trial) narrow the selection and the menu levels and grid are
' refilled after each change. Lock, unlock and temporary-lock actions each run inside one OleDb
' transaction on conSchool and refresh the grid afterwards. A custom checklist panel lets the user
' pick several divisions. The picked ids are kept as a row in dsCustom, keyed by name, with an
' IN(...) condition; listCheck reads that row back and customAdd and contentDelete rewrite it. The
' chkLod flag lets the list's ItemCheck handler and the select-all checkbox update each other
' without looping.
Imports Microsoft.Reporting.WinForms
Imports System.Data
Imports System.Data.OleDb
Imports System.Math

Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes every dsCustom row stored under Name; does nothing when the set has no table or the
    ''' table is empty.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        Dim row As Integer
        Dim dRow As DataRow
        If dsCustom.Tables.Count > 0 Then
            If dsCustom.Tables(0).Rows.Count > 0 Then
                For row = 0 To dsCustom.Tables(0).Rows.Count - 1
                    dRow = dsCustom.Tables(0).Rows(row)
                    If dRow("Name") = Name Then
                        dsCustom.Tables(0).Rows(row).Delete()
                    End If
                Next row
                ' Delete only marks rows, so AcceptChanges is what removes them; customAdd and
                ' listCheck address rows by position and need the removed rows gone.
                dsCustom.AcceptChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends one dsCustom row for Name whose Id column holds the selected ids as a comma list and
    ''' whose Condition column holds "Name IN(list) ".
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        ' Commits any pending deletions first, so Rows.Count below is the true position of the new
        ' row.
        dsCustom.AcceptChanges()
        Dim str As String
        Dim i As Integer
        i = 0
        ' The loop is bounded by the form-level index, not by value.Length, so only the first
        ' index entries are used; callers reach this only when index > 0, so the list is never
        ' left at an older value.
        For index2 As Integer = 0 To index - 1
            If index2 = 0 Then
                customCourseId = value(index2)
            Else
                customCourseId = customCourseId & "," & value(index2)
            End If
        Next
        ' Example: Name "X" with index 3 and value {4, 7, 9} gives customCourseId "4,7,9" and
        ' Condition "X IN(4,7,9) ".
        str = Name & " IN(" & customCourseId & ") "
        ' Rows.Add() appends at the end, so the old count is the new row's index.
        i = dsCustom.Tables(0).Rows.Count

        dsCustom.Tables(0).Rows.Add()

        dsCustom.Tables(0).Rows(i)("Name") = Name
        dsCustom.Tables(0).Rows(i)("Condition") = str
        dsCustom.Tables(0).Rows(i)("Id") = customCourseId
    End Sub

    ''' <summary>
    ''' Rebuilds the checklist from the combo and checks the entries whose ids were stored earlier
    ''' under Name, so reopening the panel shows the previous choice.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        Dim i As Integer
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        ' Only the division combo fills the list. Its first two items are skipped, so only real
        ' entries appear.
        If cbo.Name = cboDivision.Name Then
            For i = 2 To cbo.Items.Count - 1
                Dim lvi As New ListViewItem
                ' A new ListViewItem already holds sub-item 0, so the combo's column 0 lands in
                ' sub-item 1 (the hidden Id column) and column 1 in sub-item 2 (Name).
                lvi.SubItems.Add(cbo.Items(i).Item(0))
                lvi.SubItems.Add(cbo.Items(i).Item(1))
                lstCustom.Items.Add(lvi)
            Next
        End If
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                ' If several rows carry this Name, the last one wins.
                arrayId = Split(dsCustom.Tables(0).Rows(i).Item("Id").ToString, ",")
            End If
        Next

        ' Example: a stored Id of "4,7" checks exactly the list items whose hidden Id text is "4"
        ' or "7".
        If Not IsNothing(arrayId) Then
            For j As Integer = 0 To arrayId.Length - 1
                For i = 0 To lstCustom.Items.Count - 1
                    If arrayId.GetValue(j) = lstCustom.Items(i).SubItems(1).Text Then
                        lstCustom.Items(i).Checked = True
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows the custom panel on top. The controls are disabled and the panel is moved to its fixed
    ''' spot only when the current combo is cboDivision, which callers set before calling.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        If ctrl.Name = "cboDivision" Then
            uEnableControls(False, cboUser, cboCourse, cboDivision, cboTerm, cboAssessment, cboTrial, dtpDate, btnLock, btnUnlock, btnTemp)
        End If

        pnlCustom.Focus()
        If ctrl.Name = "cboDivision" Then
            pnlCustom.Location = New Point(76, 86)
        End If
        pnlCustom.BringToFront()
    End Sub

    ''' <summary>
    ''' Sets up the checklist with a checkbox column, an Id column of width 0 and a Name column. The
    ''' Id stays invisible but is still read by listCheck for matching.
    ''' </summary>
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub

    Private Sub frmDatewiseLocking_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Runs only while cboUser is the active control. Selection changes raised while another
    ''' control has focus, such as those from refilling combos, therefore do not cascade again.
    ''' </summary>
    Private Sub cboUser_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUser.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboUser" Then
                    If cboUser.SelectedValue <> Nothing Then
                        ' Dependent combos are refilled top-down in hierarchy order, then the menu
                        ' levels and the grid.
                        fillCourse()
                        fillDivision()
                        fillAssessment()

                        fillTerm()
                        fillTrial()
                        fillMenulevel()
                        fillGrid()
                    End If
                    ' The date is reset to the server date even when no user is selected.
                    dtpDate.Value = getServerDate()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A course change invalidates any custom division pick, so the stored division row is dropped
    ''' before divisions are refilled. initGrid is used here rather than fillGrid.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Division)
                        fillDivision()
                        fillAssessment()

                        fillTerm()
                        fillTrial()
                        fillMenulevel()
                        initGrid()
                    End If
                    dtpDate.Value = getServerDate()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Three cases by SelectedValue: -9998 opens the custom checklist, -9999 reloads without
    ''' touching the stored custom row, and any other value is a single division that discards the
    ''' custom pick.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    ' ctrl records which combo the custom panel serves; showSelectCustom and the
                    ' panel's OK and Cancel handlers read it.
                    ctrl = cboDivision
                    If cboDivision.SelectedValue = -9998L Then
                        chkCustomSelectAll.Checked = False
                        listCheck(clscustomarray.Division, cboDivision)
                        showSelectCustom(cboDivision)
                        ' cmbString tells the OK and Cancel handlers which stored custom row to
                        ' rewrite or check.
                        cmbString = clscustomarray.Division
                        cboDivision.Focus()
                    ElseIf cboDivision.SelectedValue = -9999L Then
                        getDivisionId()
                        cboDivision.Focus()
                        fillMenulevel()
                        fillGrid()
                    Else
                        ' Array.Clear empties the elements but keeps the array, so a later
                        ' listCheck without a stored row finds no ids to match.
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        pnlCustom.Visible = False
                        uEnableControls(True, cboUser, cboCourse, cboDivision, cboTerm, cboAssessment, cboTrial, dtpDate, btnLock, btnUnlock, btnTemp)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Division)
                        getDivisionId()
                        fillMenulevel()
                        fillGrid()
                    End If
                    dtpDate.Value = getServerDate()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                ' Uses And rather than AndAlso, so SelectedValue is read even when the combo is
                ' not active.
                If Me.ActiveControl.Name = "cboAssessment" And cboAssessment.SelectedValue <> Nothing Then
                    ctrl = cboAssessment
                    fillTerm()
                    fillTrial()
                    fillMenulevel()
                    fillGrid()
                End If
                ' Unlike in the term and trial handlers, this reset runs whenever any control is
                ' active, even if the condition above failed.
                dtpDate.Value = getServerDate()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" And cboTerm.SelectedValue <> Nothing Then
                    ctrl = cboTerm
                    fillTrial()
                    fillMenulevel()
                    fillGrid()
                    dtpDate.Value = getServerDate()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" And cboTrial.SelectedValue <> Nothing Then
                    ctrl = cboTrial
                    fillMenulevel()
                    fillGrid()
                    dtpDate.Value = getServerDate()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Validates, gathers subjects outside the transaction, then runs lock inside one transaction
    ''' and refreshes the grid only after commit.
    ''' </summary>
    Private Sub btnLock_Click(sender As Object, e As EventArgs) Handles btnLock.Click
        Dim trnConn As OleDbTransaction
        Dim trnFlag As Boolean = False
        Try
            If isValidSave() Then
                getSubjects()
                Me.Cursor = Cursors.WaitCursor
                trnConn = conSchool.BeginTransaction
                ' trnFlag is true only between BeginTransaction and Commit, so the catch rolls
                ' back only a transaction that is still open. An error in the refresh after commit
                ' is just reported.
                trnFlag = True
                lock(trnConn)
                trnConn.Commit()
                trnFlag = False
                fillGrid()
                fillMenulevel()
                dtpDate.Value = getServerDate()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If trnFlag = True Then
                trnConn.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Unlock asks for confirmation and only proceeds when chkIfExist finds existing records. The
    ''' grid and menu levels are refreshed even if the user declines or nothing exists.
    ''' </summary>
    Private Sub btnUnlock_Click(sender As Object, e As EventArgs) Handles btnUnlock.Click
        Dim trnConn As OleDbTransaction
        Dim trnFlag As Boolean = False
        Try
            If isValidUnlock() Then
                getSubjects()
                If chkIfExist() Then
                    If uMsgBoxDelete("Datewise Locking ") Then
                        Me.Cursor = Cursors.WaitCursor
                        trnConn = conSchool.BeginTransaction
                        trnFlag = True
                        Unlock(trnConn)
                        trnConn.Commit()
                        trnFlag = False
                        dtpDate.Value = getServerDate()
                    End If
                End If
                fillGrid()
                fillMenulevel()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If trnFlag = True Then
                trnConn.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Temporary lock is validated with the same isValidUnlock check as unlock, then runs Templock
    ''' in its own transaction.
    ''' </summary>
    Private Sub btnTemp_Click(sender As Object, e As EventArgs) Handles btnTemp.Click
        Dim trnConn As OleDbTransaction
        Dim trnFlag As Boolean = False
        Try
            If isValidUnlock() Then
                getSubjects()
                Me.Cursor = Cursors.WaitCursor
                trnConn = conSchool.BeginTransaction
                trnFlag = True
                Templock(trnConn)
                trnConn.Commit()
                trnFlag = False
                fillGrid()
                fillMenulevel()
                dtpDate.Value = getServerDate()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            If trnFlag = True Then
                trnConn.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the tree consistent: a node's check state is pushed down to every child, and checking
    ''' a node also checks all of its ancestors.
    ''' </summary>
    Private Sub tvAvoidStructure_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvAvoidStructure.AfterCheck
        Try
            Dim node As TreeNode = e.Node
            Dim parentNode As TreeNode = node.Parent
            ' Setting a child's Checked raises AfterCheck for that child, so this recursion
            ' reaches every descendant.
            For Each subNode As TreeNode In node.Nodes
                subNode.Checked = node.Checked
            Next

            If parentNode Is Nothing Then Exit Sub
            If node.Checked = True Then
                While Not parentNode Is Nothing
                    ' The handler is detached while the parent is checked. Otherwise the parent's
                    ' own AfterCheck would push Checked onto all its children and check the
                    ' siblings too.
                    RemoveHandler parentNode.TreeView.AfterCheck, AddressOf tvAvoidStructure_AfterCheck
                    parentNode.Checked = True
                    AddHandler parentNode.TreeView.AfterCheck, AddressOf tvAvoidStructure_AfterCheck
                    parentNode = parentNode.Parent
                End While
            Else
                ' Unchecking is handed to UncheckParent instead of clearing ancestors directly.
                UncheckParent(parentNode)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Error !")
        End Try
    End Sub

    ''' <summary>
    ''' Gives alternating row colours (even rows white, odd rows light grey) to every column except
    ''' the merged division and subject columns and the tool-name column.
    ''' </summary>
    Private Sub dgvUserPower_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvUserPower.CellFormatting
        Try
            If e.ColumnIndex <> cxDivision And e.ColumnIndex <> cxSubjectName And e.ColumnIndex <> cxOptSubjectName And e.ColumnIndex <> cxToolName Then
                With dgvUserPower
                    If e.RowIndex Mod 2 = 0 Then
                        e.CellStyle.BackColor = Color.White
                    Else
                        e.CellStyle.BackColor = Color.FromArgb(224, 224, 224)
                    End If
                End With
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Custom-paints the division and subject columns so runs of equal values look like one merged
    ''' cell. The header row and empty values keep default painting.
    ''' </summary>
    Private Sub dgvUserPower_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles dgvUserPower.CellPainting
        Try
            If e.FormattedValue <> "" Then
                If e.ColumnIndex = cxDivision Or e.ColumnIndex = cxSubjectName Or e.ColumnIndex = cxOptSubjectName Then
                    If e.RowIndex <> -1 Then
                        Using gridBrush As Brush = New SolidBrush(dgvUserPower.GridColor), backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                            Using gridLinePen As Pen = New Pen(gridBrush)
                                ' Clear cell
                                e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

                                ' Draw lines
                                ' Bottom border line of the cell when it is the last row or cell value below the current cell is different than the current cell

                                ' Bottom border line
                                If e.RowIndex <> dgvUserPower.Rows.Count - 1 Then
                                    ' A bottom border is drawn only where a run ends: the next
                                    ' row's value differs, is Nothing, or this is the last row.
                                    If dgvUserPower.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing Then
                                        If e.RowIndex < dgvUserPower.Rows.Count - 1 _
                                            AndAlso dgvUserPower.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1,
                                                e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                        End If
                                    Else
                                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1,
                                           e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                    End If
                                Else
                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1,
                                        e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                End If

                                ' Right border line
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top,
                                        e.CellBounds.Right - 1, e.CellBounds.Bottom)

                                ' The text is drawn only on the first row of a run (row 0, or the
                                ' row above holds a different value). Example: A, A, B draws "A"
                                ' on row 0 and "B" on row 2, with borders under rows 1 and 2.
                                If Not e.Value Is Nothing Then
                                    If e.RowIndex > 0 Then
                                        If dgvUserPower.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString() Then
                                            e.Graphics.DrawString(e.Value, e.CellStyle.Font, Brushes.Black,
                                                e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                                        End If
                                    Else
                                        e.Graphics.DrawString(e.Value, e.CellStyle.Font, Brushes.Black,
                                            e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)

                                    End If
                                End If
                                ' Handled stops the grid's default painting from overwriting the
                                ' merged look.
                                e.Handled = True
                            End Using
                        End Using
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Passes this form's name to frmMultipleCourseLocking through FrmName before showing it
    ''' modally. ShowDialog blocks until that form closes.
    ''' </summary>
    Private Sub linklblLocking_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linklblLocking.LinkClicked
        Dim frm_Ref_Name As String
        frm_Ref_Name = Me.Name.ToString
        frmMultipleCourseLocking.Close()
        frmMultipleCourseLocking.FrmName(frm_Ref_Name)
        frmMultipleCourseLocking.BringToFront()
        frmMultipleCourseLocking.ShowDialog()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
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
    ''' Enter moves focus along the chain User, Course, Division, Assessment, Term, Trial, Date,
    ''' Lock. Because focus moves, the next combo becomes the ActiveControl that its
    ''' SelectedIndexChanged handler checks for.
    ''' </summary>
    Private Sub cboUser_KeyDown(sender As Object, e As KeyEventArgs) Handles cboUser.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboCourse.Focus()
        End If
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboDivision.Focus()
        End If
    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboAssessment.Focus()
        End If
    End Sub

    Private Sub cboAssessment_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessment.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTrial.Focus()
        End If
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = Keys.Enter Then
            dtpDate.Focus()
        End If
    End Sub

    Private Sub dtpDate_KeyDown(sender As Object, e As KeyEventArgs) Handles dtpDate.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnLock.Focus()
        End If
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item changes, so the item being toggled is judged by e.NewValue
    ''' and the others by Checked. Select-all ends up checked only if every item will be checked; an
    ''' empty list also checks it.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For index As Integer = 0 To lstCustom.Items.Count - 1
                If index = e.Index Then
                    If e.NewValue <> CheckState.Unchecked Then
                        Continue For
                    Else
                        ' chkLod = 1 makes chkCustomSelectAll_CheckedChanged skip its loop, so
                        ' clearing select-all does not uncheck every item.
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                ElseIf lstCustom.Items(index).Checked = False Then
                    chkLod = 1
                    chkCustomSelectAll.Checked = False
                    chkLod = 0
                    Exit Sub
                End If
            Next
            ' With chkLod at 0 this change is not suppressed, so CheckedChanged then sets every
            ' item checked.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when chkLod is 0, that is, when the user toggles the box. It then checks or
    ''' unchecks all items, and chkLod is always reset afterwards.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For index As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(index).Checked = True
                    Next
                Else
                    For index As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(index).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the panel choice. index and strarray are read only after customOKk has run, so it
    ''' must come first.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        customOKk()
        If index > 0 Then
            If cmbString = clscustomarray.Division Then
                contentDelete(clscustomarray.Division)
                customAdd(clscustomarray.Division, strarray)
                getDivisionId()
            End If
        Else
            ' Nothing selected falls back to -9999 and the stored custom row is removed.
            ctrl.SelectedValue = -9999
            If cmbString = clscustomarray.Division Then
                contentDelete(clscustomarray.Division)
            End If
        End If

        ' When every item is ticked, the combo is set to -9998 so it shows the custom entry.
        If chkCustomSelectAll.Checked = True Then
            ctrl.SelectedValue = -9998
        End If
        fillMenulevel()
        fillGrid()

        ctrl.Focus()

        pnlCustom.Visible = False
        uEnableControls(True, cboUser, cboCourse, cboDivision, cboTerm, cboAssessment, cboTrial, dtpDate, btnLock, btnUnlock, btnTemp)
    End Sub

    ''' <summary>
    ''' Closes the panel. If no custom row is stored for cmbString, the combo reverts to -9999, and
    ''' the stored division row is removed only when the combo has no selection.
    ''' </summary>
    Private Sub btnCustomCancel_Click_1(sender As Object, e As EventArgs) Handles btnCustomCancel.Click

        pnlCustom.Visible = False
        uEnableControls(True, cboUser, cboCourse, cboDivision, cboTerm, cboAssessment, cboTrial, dtpDate, btnLock, btnUnlock, btnTemp)

        Dim chkData As Integer
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For r As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                ' Column 0 of each stored row is compared with cmbString; a match sets chkData to
                ' 1 and keeps the current selection.
                If dsCustom.Tables(0).Rows(r).Item(0) = cmbString Then
                    chkData = 1
                End If
            Next
        Else
            ' With no stored rows at all, the division combo is reset directly; chkData also stays
            ' 0, so the reset below runs as well.
            cboDivision.SelectedValue = -9999
        End If

        If chkData = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Division Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Division)
                End If
            End If
            ctrl.SelectedValue = -9999
        End If
        fillMenulevel()
        fillGrid()
        chkCustomSelectAll.Checked = False

        uEnableControls(True, cboUser, cboCourse, cboDivision, cboTerm, cboAssessment, cboTrial, dtpDate, btnLock, btnUnlock, btnTemp)
    End Sub
End Class
