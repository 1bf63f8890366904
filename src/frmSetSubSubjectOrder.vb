' Lets the user pick a section, a course and a course subject, loads that subject's sub-subjects
' from USACourseSubSubjectTrial into a grid, and writes the edited Order values back as
' SubSubjectOrder. Each combo narrows the next one, and any selection change clears the grid. The
' grid must then be reloaded with View before Save. Save validates the grid, then updates the
' trial rows inside one OleDb transaction on conSchool and resets the grid and subject list.
' strQry, cmd and coursePartId are shared scratch state: fillSubject sets coursePartId and reads
' it in the same call.
Imports System.Data.OleDb

Public Class frmSetSubSubjectOrder

    Dim strQry As String
    Dim cmd As OleDbCommand
    Dim coursePartId As Integer

    ''' <summary>
    ''' Column indices of the grid, in the same order as the header array passed to uDgdfillHeader
    ''' in initGrid; changing one means changing that array too.
    ''' </summary>
    Const cxCourseSubSubjectTrialId As Byte = 0
    Const cxSlNo As Byte = 1
    Const cxSubjectId As Byte = 2
    Const cxSubject As Byte = 3
    Const cxSlOrder As Byte = 4

    ''' <summary>
    ''' Background for the blank rows initGrid creates; assigned in init before the first initGrid
    ''' call.
    ''' </summary>
    Public gInactiveRowColor As Color = Nothing
    Const cnstGridMinRows As Byte = 25
    ''' <summary>
    ''' Column-to-value map for saveRecords; save builds a new one for each row it updates.
    ''' </summary>
    Private ht As Hashtable

    Private Sub init()
        gInactiveRowColor = Color.FromArgb(235, 235, 235)

        'Titlebar icon
        showTitleIcon(Me)

        ' refreshform fills the combos in dependency order, so each fill reads the selection the
        ' previous one just made.
        refreshform()
    End Sub

    Private Sub refreshform()
        fillSection()
        fillCourse()
        fillSubject()

        initGrid()
    End Sub

    Private Sub fillSection()
        cboSection.DataSource = Nothing
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ' A selected value of -99999 is treated as no selection, as isValidView shows. WHERE 1=2
        ' is always false, so the combo is still bound through the same helper but has no courses.
        If cboSection.SelectedValue = -99999L Then
            ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        End If
    End Sub

    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("USASubjectMaster.SubjectId", "SubjectName", "USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Finds the course part with PartId 1 for the chosen course. If no row matches,
            ' ExecuteScalar returns Nothing and coursePartId becomes 0, so the subject list comes
            ' out empty.
            strQry = "SELECT USACoursePart.CoursePartId FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId " _
            & "WHERE (((USACoursePart.[CourseID])=?) AND ((USAPartMaster.PartId)=1))"
            cmd = New OleDbCommand(strQry, conSchool)
            cmd.Parameters.AddWithValue("@CourseID", cboCourse.SelectedValue)
            coursePartId = cmd.ExecuteScalar

            ' The combo value is CourseSubjectId, not SubjectId; fillGrid and save filter on it.
            ' Joining to USACourseSubSubjectTrial lists only subjects that have sub-subjects,
            ' DISTINCT removes the duplicates that join produces, and subjects with status 'O' are
            ' left out.
            ucboFillBySort("Distinct USACourseSubject.CourseSubjectId", "SubjectName", " " _
                          & "(USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId)" _
                          & " INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId" _
                          & " WHERE (((USASubjectMaster.SubjectStatus)<>'O') AND ((USACourseSubject.CoursePartId)=" & coursePartId & "))", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        End If
    End Sub

    Private Sub initGrid()
        DgvSetSubSubjectOrder.Enabled = True
        ' Rows and columns are rebuilt from scratch, so this also wipes any Order values not yet
        ' saved.
        DgvSetSubSubjectOrder.Rows.Clear()
        DgvSetSubSubjectOrder.Columns.Clear()

        uDgdfillHeader(DgvSetSubSubjectOrder, {"CourseSubSubjectTrialId", "Sl.No.", "SubjectId", "Sub Subject", "Order"})
        'MUST be called after uDgdfillHeader
        uDgdSetColumnWidthAuto(DgvSetSubSubjectOrder, {0, 0.5, 0, 3, 1})
        'ALIGN THE HEADER and contents of specific columns
        udgdColumnAlign(DgvSetSubSubjectOrder, DataGridViewContentAlignment.MiddleLeft, {cxSlNo, cxSubject, cxSlOrder})
        'COLUMNS not to be sorted
        udgdColumnNotSortable(DgvSetSubSubjectOrder, {cxCourseSubSubjectTrialId, cxSlNo, cxSubjectId, cxSubject, cxSlOrder})
        ' Shows 25 blank gray rows so the grid looks filled before View is pressed.
        DgvSetSubSubjectOrder.Rows.Add(cnstGridMinRows)
        DgvSetSubSubjectOrder.GridColor = Color.Gray
        DgvSetSubSubjectOrder.RowHeadersVisible = False
        DgvSetSubSubjectOrder.Columns(cxSlNo).ReadOnly = True
        DgvSetSubSubjectOrder.Columns(cxSlOrder).ReadOnly = True
        DgvSetSubSubjectOrder.Columns(cxSubject).ReadOnly = True
        For Each gridRow As DataGridViewRow In DgvSetSubSubjectOrder.Rows
            gridRow.DefaultCellStyle.BackColor = gInactiveRowColor
        Next
        DgvSetSubSubjectOrder.ClearSelection()
    End Sub

    ''' <summary>
    ''' Checks the combos top-down and focuses the first one still at -99999, so only one message
    ''' appears per click.
    ''' </summary>
    Private Function isValidView()
        If cboSection.SelectedValue = -99999L Then
            uMsgE("Select Section")
            cboSection.Focus()
            isValidView = False
        ElseIf cboCourse.SelectedValue = -99999L Then
            uMsgE("Select Course")
            cboCourse.Focus()
            isValidView = False
        ElseIf cboSubject.SelectedValue = -99999L Then
            uMsgE("Select Subject")
            cboSubject.Focus()
            isValidView = False
        Else
            isValidView = True
        End If
    End Function

    Private Sub fillGrid()
        Dim dtSubSubject As New DataTable
        Dim rowIndex As Integer

        ' Distinct sub-subjects of the selected CourseSubjectId, sorted by their current
        ' SubSubjectOrder; CourseSubSubjectTrialId is not selected, so that grid column stays
        ' empty here.
        dtSubSubject = getDataTable("SELECT DISTINCT  USACourseSubSubjectTrial.SubjectId, USASubjectMaster.SubjectName, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubSubjectOrder" & vbCrLf _
                                    & "FROM USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId" & vbCrLf _
                                    & "WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & "))" & vbCrLf _
                                    & "ORDER BY USACourseSubSubjectTrial.SubSubjectOrder" & vbCrLf, conSchool, Nothing)

        With DgvSetSubSubjectOrder
            .Rows.Clear()
            .Rows.Add(cnstGridMinRows)

            ' Fills one grid row per data row, starting from the 25 blank rows and appending one
            ' at a time beyond them; for example, 30 sub-subjects append rows 25 to 29. Sl.No. is
            ' the 1-based position, so for example row index 0 shows 1.
            For rowIndex = 0 To dtSubSubject.Rows.Count - 1
                If rowIndex >= .Rows.Count Then .Rows.Add()
                .Rows(rowIndex).Cells(cxSlNo).Value = rowIndex + 1
                .Rows(rowIndex).Cells(cxSubjectId).Value = dtSubSubject.Rows(rowIndex)("SubjectId")

                .Rows(rowIndex).Cells(cxSubject).Value = dtSubSubject.Rows(rowIndex)("SubjectName")

                ' An order of 0 is shown as a blank cell; isGridEmpty then treats that blank as a
                ' missing order.
                If dtSubSubject.Rows(rowIndex)("SubSubjectOrder") <> 0 Then
                    .Rows(rowIndex).Cells(cxSlOrder).Value = dtSubSubject.Rows(rowIndex)("SubSubjectOrder")
                Else
                    .Rows(rowIndex).Cells(cxSlOrder).Value = ""
                End If

                ' Opens the Order cell only on rows that received data; the trailing blank rows
                ' keep the column-level read-only set in initGrid.
                .Rows(rowIndex).Cells(cxSlOrder).ReadOnly = False
                .Rows(rowIndex).Cells(cxSlNo).ReadOnly = True
                .Rows(rowIndex).Cells(cxSubject).ReadOnly = True
            Next
            dtSubSubject.Dispose()
            .GridColor = Color.Gray
        End With
    End Sub

    Private Sub txtBoxSlOrder_KeyPress(sender As Object, e As KeyPressEventArgs)
        If DgvSetSubSubjectOrder.CurrentCell.ColumnIndex = cxSlOrder Then
            ' Keystroke filtering for the Order editor is delegated to decimalTextBox; it is
            ' skipped for any other column that shares the editing TextBox.
            decimalTextBox(sender, True, e, 2, False)
        End If
    End Sub

    Private Sub txtBoxSlOrder_Leave(sender As Object, e As EventArgs)
        Try
            Select Case DgvSetSubSubjectOrder.CurrentCell.ColumnIndex
                Case cxSlOrder
            End Select
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtBoxSlOrder_TextChanged(sender As Object, e As EventArgs)
        Try
            Select Case DgvSetSubSubjectOrder.CurrentCell.ColumnIndex
                Case cxSlOrder

            End Select
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Looks at each row that has a subject id, an order or a trial id. If such a row has no
    ''' subject id, or has a subject but no order, it selects the offending cell, shows a message
    ''' and returns True. Comparing with Nothing in VB also matches an empty string, so the blank
    ''' order written by fillGrid for 0 counts as missing. It returns False when every row passes.
    ''' </summary>
    Private Function isGridEmpty() As Boolean
        isGridEmpty = False
        For Each row As DataGridViewRow In DgvSetSubSubjectOrder.Rows
            If row.Cells(cxSubjectId).Value <> Nothing Or row.Cells(cxSlOrder).Value <> Nothing Or row.Cells(cxCourseSubSubjectTrialId).Value <> Nothing Then
                If row.Cells(cxSubjectId).Value Is Nothing Then
                    uMsgE("No Data To Save")
                    DgvSetSubSubjectOrder.ClearSelection()
                    row.Cells(cxSubject).Selected = True
                    DgvSetSubSubjectOrder.Focus()
                    Return True
                ElseIf row.Cells(cxSlOrder).Value = Nothing Then
                    uMsgE("Enter Sub Subject Order")
                    DgvSetSubSubjectOrder.ClearSelection()
                    row.Cells(cxSlOrder).Selected = True
                    DgvSetSubSubjectOrder.Focus()
                    Return True
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns True when no row has a sub-subject name and False as soon as one row does. With zero
    ''' rows the loop never runs, so the function returns its default, False.
    ''' </summary>
    Private Function gridNoData() As Boolean
        Dim rowIndex As Integer
        For rowIndex = 0 To DgvSetSubSubjectOrder.RowCount - 1
            If Not DgvSetSubSubjectOrder.Rows(rowIndex).Cells(cxSubject).Value = Nothing Then
                gridNoData = False
                Exit For
            Else
                gridNoData = True
            End If
        Next
        If gridNoData = True Then
            gridNoData = True
        Else
            gridNoData = False
        End If
    End Function

    ''' <summary>
    ''' Runs the checks in order. isGridEmpty shows its own message, so a True result from it just
    ''' stops. gridNoData then rejects a grid that holds no loaded rows at all.
    ''' </summary>
    Private Function isValidSave() As Boolean
        'If not view button is not clicked than  grid will be not enabled than return false for save 
        If DgvSetSubSubjectOrder.Enabled = False Then
            uMsgE("No data to save")
            btnView.Focus()
            isValidSave = False
            Exit Function
        End If
        'validating if grid  is empty
        If isGridEmpty() Then
            isValidSave = False
            Exit Function
        Else
            'grid validation only data other than null
            If gridNoData() Then
                uMsgE("No data to save")
                DgvSetSubSubjectOrder.ClearSelection()
                DgvSetSubSubjectOrder.Rows(0).Cells(cxSubject).Selected = True
                DgvSetSubSubjectOrder.Focus()
                isValidSave = False
                Exit Function
            Else
                isValidSave = True
            End If
        End If
    End Function

    Private Sub save(ByVal tranObj As OleDbTransaction)

        Dim rowIndex As Integer
        Dim subIndex As Integer
        Dim dtSubSubject As New DataTable
        Dim dtSuBSubjectFilter As DataTable
        Dim dtSubSubjectCheck As DataTable
        Dim dtSub As DataTable
        Dim drSubSubject() As DataRow
        ' The trial rows are re-read with tranObj, so the read takes part in the same transaction
        ' as the updates.
        strQry = "SELECT DISTINCT USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.SubjectId, USASubjectMaster.SubjectName, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubSubjectOrder
                    FROM USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId
                    WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & "))
                    ORDER BY USACourseSubSubjectTrial.SubSubjectOrder"

        dtSubSubject = getDataTable(strQry, conSchool, tranObj)

        For rowIndex = 0 To DgvSetSubSubjectOrder.Rows.Count - 1
            ' Only rows filled by fillGrid have a Sl.No., so the blank padding rows are skipped.
            If Not DgvSetSubSubjectOrder.Rows(rowIndex).Cells(cxSlNo).Value Is Nothing Then
                dtSubSubjectCheck = dtSubSubject.DefaultView.ToTable(True, {"SubjectId"})
                For subIndex = 0 To dtSubSubjectCheck.Rows.Count - 1
                    drSubSubject = dtSubSubject.Select("SubjectId=" & dtSubSubjectCheck.Rows(subIndex)("SubjectId"))
                    ' For the grid row whose SubjectId matches, every trial row with that
                    ' SubjectId under this course subject gets the same order. For example, if
                    ' SubjectId 7 has trial ids 12 and 13, both get the value typed on 7's grid
                    ' row.
                    If drSubSubject.Length > 0 And dtSubSubjectCheck.Rows(subIndex)("SubjectId") = DgvSetSubSubjectOrder.Rows(rowIndex).Cells(cxSubjectId).Value Then
                        dtSub = drSubSubject.CopyToDataTable
                        For rowUpdate = 0 To dtSub.Rows.Count - 1
                            ht = New Hashtable
                            ht.Add("SubSubjectOrder", DgvSetSubSubjectOrder.Rows(rowIndex).Cells(cxSlOrder).Value)
                            ' Each trial row is saved by its CourseSubSubjectTrialId, with
                            ' SubSubjectOrder as the only column in ht.
                            saveRecords("USACourseSubSubjectTrial", ht, "CourseSubSubjectTrialId=" & dtSub.Rows(rowUpdate)("CourseSubSubjectTrialId"), conSchool, tranObj)
                        Next
                    End If
                Next
            End If
        Next
    End Sub
    Private Sub setSubSubjectOrder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
            ' Focus starts on the first combo of the Section, Course, Subject chain.
            cboSection.Select()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            ' Reacts only when the user is working in this combo. Index changes fired while
            ' refreshform or another handler rebinds the combo fall through, so fills do not
            ' cascade twice.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSection" Then
                    If cboSection.SelectedValue <> Nothing Then
                        ' Course changes with the section, then subject with the course, and the
                        ' grid is cleared so that orders loaded for the old subject cannot be
                        ' saved against a new one.
                        fillCourse()
                        fillSubject()
                        initGrid()
                        cboSection.Select()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        fillSubject()
                        initGrid()
                        cboCourse.Select()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    If cboSubject.SelectedValue <> Nothing Then
                        initGrid()
                        cboSubject.Select()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                ' The grid is filled only after all three selections pass isValidView.
                fillGrid()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim sqlTrans As OleDbTransaction
        Dim isTransBegin As Boolean = False
        Try
            If isValidSave() Then
                Me.Cursor = Cursors.WaitCursor

                ' save and Commit must run on this transaction. If anything throws, the Catch
                ' rolls back only when isTransBegin shows the transaction was opened and not yet
                ' committed.
                sqlTrans = conSchool.BeginTransaction
                isTransBegin = True

                Call save(sqlTrans)
                sqlTrans.Commit()
                isTransBegin = False

                ' After a successful save the grid is reset and subjects are reloaded, so the user
                ' must press View again to see the stored order.
                initGrid()
                fillSubject()
                cboSubject.Focus()
                Me.Cursor = Cursors.Default
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            If isTransBegin = True Then sqlTrans.Rollback()

            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshform()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCloseTool_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCloseTool.Click
        Dispose()
        Me.Close()
    End Sub

    Private Sub DgvSetSubSubjectOrder_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DgvSetSubSubjectOrder.EditingControlShowing
        ' The grid reuses one editing TextBox across cells, so the handlers are removed first to
        ' avoid attaching them again on each edit. They are re-added only for the Order column.
        Dim txtBoxSlOrder As TextBox = e.Control
        RemoveHandler txtBoxSlOrder.KeyPress, AddressOf txtBoxSlOrder_KeyPress
        RemoveHandler txtBoxSlOrder.Leave, AddressOf txtBoxSlOrder_Leave
        RemoveHandler txtBoxSlOrder.TextChanged, AddressOf txtBoxSlOrder_TextChanged

        If DgvSetSubSubjectOrder.CurrentCell.ColumnIndex = cxSlOrder Then
            'Total characters allowed in a text_box (MaxLength property)
            txtBoxSlOrder.ReadOnly = False
            ' Limits an order to three characters, for example 999.
            txtBoxSlOrder.MaxLength = 3

            AddHandler txtBoxSlOrder.TextChanged, AddressOf txtBoxSlOrder_TextChanged
            AddHandler txtBoxSlOrder.KeyPress, AddressOf txtBoxSlOrder_KeyPress
            AddHandler txtBoxSlOrder.Leave, AddressOf txtBoxSlOrder_Leave

        End If
    End Sub

    Private Sub DgvSetSubSubjectOrder_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DgvSetSubSubjectOrder.CellEnter

    End Sub

    Private Sub cboSection_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSection.KeyDown
        Try
            ' Enter moves focus along the chain Section, Course, Subject, then View.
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
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnView.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
