' Deletes sub-subject trial links for the selected course subject, and drives the form's chain of
' combo boxes and its sub-subject grid. Each combo handler acts only when its own combo is the
' active control, refills the combos below it in the order section, course, subject, assessment,
' term, trial, and resets max mark, the grid and the custom trial list. While the subject column
' is being edited, subjects not yet in the grid are listed in the dgvsub popup placed under the
' cell. toolGridRowIndex and toolGridColIndex are written on cell leave and end edit and read on
' cell enter to decide when that popup hides.
Imports System.Data.OleDb
Imports System.Math

Partial Public Class frmCourseSubSubject
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs inside the caller's transaction, so the caller decides whether to commit or roll back.
    ''' When strEssOnlineSchoolId is set and existEssConnect reports a blocking upload, nothing is
    ''' deleted and only a message is shown.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        If strEssOnlineSchoolId <> "" AndAlso existEssConnect(Me.cboSubject.SelectedValue, tranObj) = True Then
            uMsgE("Can't Delete, mark entry already uploaded")
            Exit Sub
        End If
        ' For -9999 the assessment id is looked up first, then each trial of that assessment is
        ' deleted in turn. getCourseSubTrialId2 sets the field courseSubTrialId2 that the next
        ' deleteRecords reads, so the two calls must stay in this order inside the loop.
        If Me.cboTrial.SelectedValue = -9999L Then
            getAssessmentId(tranObj)
            Dim dt = mdlDatabase.getDataTable("SELECT USATrialMaster.TrialId, USATrialMaster.TrialName FROM USATrialMaster WHERE (((USATrialMaster.AssessmentId)=" & Me.AssessmentId & "))", conSchool, tranObj)
            For index As Integer = 0 To dt.Rows.Count - 1
                getCourseSubTrialId2(dt.Rows(index).Item("TrialId"), tranObj)
                mdlDatabase.deleteRecords("USACourseSubSubjectTrial", "CourseSubjectTrialId=" & courseSubTrialId2, mdlConnection.conSchool, tranObj)
            Next
        ElseIf Me.cboTrial.SelectedValue = -9998L Then
            ' For -9998 the current AssessmentId is used without calling getAssessmentId. The
            ' trial rows are then filtered in memory to the ids held in cboTrial.Tag, so a Tag of
            ' "4,7" keeps only trials 4 and 7.
            Dim dt = mdlDatabase.getDataTable("SELECT USATrialMaster.TrialId, USATrialMaster.TrialName FROM USATrialMaster WHERE (((USATrialMaster.AssessmentId)=" & Me.AssessmentId & "))", conSchool, tranObj)
            Dim dr = dt.Select("TrialId IN (" & Me.cboTrial.Tag & ")")
            For index As Integer = 0 To dr.Count - 1
                getCourseSubTrialId2(dr(index).Item("TrialId"), tranObj)
                mdlDatabase.deleteRecords("USACourseSubSubjectTrial", "CourseSubjectTrialId=" & courseSubTrialId2, mdlConnection.conSchool, tranObj)
            Next
        Else
            ' Any other trial value deletes the single link whose id was already stored in
            ' courseSubTrialId.
            mdlDatabase.deleteRecords("USACourseSubSubjectTrial", "CourseSubjectTrialId=" & courseSubTrialId, mdlConnection.conSchool, tranObj)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when an upload row exists for this course subject, the selected term and
    ''' the trials in cboTrial.Tag, and at least one such row is QUEUED or is COMPLETED with
    ''' DownloadStatus 'N'. No rows, or rows in any other state, give False.
    ''' </summary>
    Private Function existEssConnect(ByVal courseSubjectId As Long, Optional ByVal sqlTran As OleDbTransaction = Nothing) As Boolean
        Dim blnExist As Boolean
        Dim dtIdentity As New DataTable
        dtIdentity = mdlDatabase.getDataTable("Select * From USAUploadMarkEntryeSSOnline WHERE USAUploadMarkEntryeSSOnline.CourseSubjectId= " & courseSubjectId & " AND USAUploadMarkEntryeSSOnline.TermId =" & Me.cboTerm.SelectedValue & " AND USAUploadMarkEntryeSSOnline.TrialId IN( " & Me.cboTrial.Tag & ")", conSchool, sqlTran)
        Dim blnUploadStatus As Boolean = False
        If dtIdentity.Rows.Count > 0 Then
            ' Both filters run on the rows already fetched, and either match on its own sets the
            ' flag, so a queued row blocks just as a completed but undownloaded row does.
            Dim dtUploaded As DataRow() = dtIdentity.Select("UploadStatus='QUEUED'")
            Dim dtUploadSuccDown As DataRow() = dtIdentity.Select("UploadStatus='COMPLETED' And DownloadStatus='N'")
            If dtUploaded.Length > 0 Then
                blnUploadStatus = True
            ElseIf dtUploadSuccDown.Length > 0 Then
                blnUploadStatus = True
            End If
        End If
        If blnUploadStatus Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub frmCourseSubSubjectAssessment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors raised by init are passed to errorTrap instead of escaping the Load event.
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            ' Because of the ActiveControl name check, SelectedIndexChanged events that reach this
            ' handler while another control has focus, such as those raised while the combos are
            ' refilled, do nothing here.
            If Not IsNothing(Me.ActiveControl) AndAlso (Me.ActiveControl.Name = "cboSection" And Me.cboSection.SelectedValue <> vbNullString) Then
                ' The lower combos are refilled from course down to trial. Max mark, grid, custom
                ' trial list and the select-all box are then cleared so nothing from the previous
                ' section stays on screen.
                Me.cboCourse.DataSource = Nothing
                fillCourse()
                fillSubject()
                fillAssessment()
                fillTerm()
                fillTrial()
                Me.txtMaxMark.Clear()
                initGrid()
                contentDelete(clscustomarray.Trial)
                chkCustomSelectAll.Checked = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso (Me.ActiveControl.Name = "cboCourse" And Me.cboCourse.SelectedValue <> vbNullString) Then
                ' Same reset as for section, starting one level lower. The section and course
                ' choices are kept.
                Me.cboSubject.DataSource = Nothing
                fillSubject()
                fillAssessment()
                fillTerm()
                fillTrial()
                Me.txtMaxMark.Clear()
                initGrid()
                contentDelete(clscustomarray.Trial)
                chkCustomSelectAll.Checked = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSubject" AndAlso Me.cboSubject.SelectedValue <> vbNullString Then
                ' Refills from assessment down and leaves section, course and subject as they are.
                Me.cboAssessment.DataSource = Nothing
                fillAssessment()
                fillTerm()
                fillTrial()
                Me.txtMaxMark.Clear()
                initGrid()
                contentDelete(clscustomarray.Trial)
                chkCustomSelectAll.Checked = False
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try
            ' Unlike the other combo handlers, this one has no SelectedValue check. It fills the
            ' trial combo through fillEmptyTrial instead of fillTrial, so a new trial list only
            ' comes after a term is chosen.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboAssessment" Then
                Me.cboTerm.DataSource = Nothing
                fillTerm()
                contentDelete(clscustomarray.Trial)
                chkCustomSelectAll.Checked = False
                fillEmptyTrial()
                initGrid()
                Me.txtMaxMark.Clear()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" AndAlso Me.cboTerm.SelectedValue <> vbNullString Then
                ' getTermId runs before fillTrial, so the trial list is filled with the new term
                ' already fetched.
                Me.cboTrial.DataSource = Nothing
                getTermId()
                fillTrial()

                initGrid()
                Me.txtMaxMark.Clear()
                contentDelete(clscustomarray.Trial)
                chkCustomSelectAll.Checked = False


            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTrial" Then
                ' ctrl is pointed at the trial combo before the branch, whichever trial value is
                ' chosen.
                ctrl = Me.cboTrial
                If Me.cboTrial.SelectedValue <> vbNullString Then
                    ' -9998 opens the custom trial pick list and records the Trial key in
                    ' cmbString. Any other value drops any custom selection and loads that trial's
                    ' max mark through getMaxMarkSubTrial.
                    If Me.cboTrial.SelectedValue = -9998L Then
                        listCheck(clscustomarray.Trial, Me.cboTrial)
                        showSelectCustom(Me.cboTrial)
                        Me.cmbString = clscustomarray.Trial
                        initGrid()
                        Me.cboTrial.Focus()
                        Me.txtMaxMark.Clear()
                    Else
                        Me.txtMaxMark.Text = ""
                        Me.chkCustomSelectAll.Checked = False
                        contentDelete(Me.clscustomarray.Trial)
                        getMaxMarkSubTrial()
                        initGrid()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtMaxMark_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxMark.TextChanged
    End Sub


    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            ' checkMaxAssMarkEqual runs before isValidView, whatever the validation result.
            checkMaxAssMarkEqual()
            If isValidView() Then
                initItemGrid()
                viewData()
                ' The grid's read-only state is only set when the term is not -9999. It becomes
                ' read-only when isExistinSubSubjectMarkEntry is true, and stays as it was
                ' otherwise.
                If Not Me.cboTerm.SelectedValue = -9999L Then
                    If isExistinSubSubjectMarkEntry() Then
                        dgvCourseSubSubject.ReadOnly = True
                    Else
                        dgvCourseSubSubject.ReadOnly = False
                    End If
                End If
                Me.dgvCourseSubSubject.ClearSelection()
                ' With no grid rows, Rows(0) throws, and the catch reports it through errorTrap.
                Me.dgvCourseSubSubject.Rows(0).Cells(cxSubject).Selected = True
                Me.dgvCourseSubSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub dgvCourseSubjectTool_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCourseSubSubject.CellEndEdit
        Try
            ' Saves where editing ended, for the cell-enter checks. If the popup is showing, focus
            ' moves to it.
            blnSelectionChange = True
            toolGridColIndex = dgvCourseSubSubject.CurrentCell.ColumnIndex
            toolGridRowIndex = dgvCourseSubSubject.CurrentRow.Index

            If dgvsub.Visible Then
                dgvsub.Focus()
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvCourseSubjectTool_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCourseSubSubject.CellEnter
        Try
            ' Acts only when the row above already holds a subject. The serial number becomes the
            ' previous row's plus one: a previous value of 3 gives 4, and a blank gives 1 because
            ' Val returns 0.
            If dgvCourseSubSubject.CurrentRow.Index <> 0 AndAlso dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index - 1).Cells(cxSubjectId).Value <> vbNullString Then
                ' A row not flagged as existing keeps subject, max score and order editable,
                ' unless marks were already entered, in which case the whole grid turns read-only.
                ' An existing row is greyed, its subject and max score are locked, and only its
                ' order stays editable.
                If dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index).Cells(cxExists).Value <> "True" Then
                    dgvCourseSubSubject.CurrentRow.DefaultCellStyle.BackColor = Color.White
                    dgvCourseSubSubject.CurrentRow.Cells(cxSlNo).Value = Val(dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index - 1).Cells(cxSlNo).Value) + 1

                    If isExistinSubSubjectMarkEntry() Then
                        dgvCourseSubSubject.ReadOnly = True
                    Else
                        dgvCourseSubSubject.CurrentRow.Cells(cxMaxScore).ReadOnly = False
                        dgvCourseSubSubject.CurrentRow.Cells(cxSlOrder).ReadOnly = False
                        dgvCourseSubSubject.CurrentRow.Cells(cxSubject).ReadOnly = False
                    End If
                Else
                    dgvCourseSubSubject.CurrentRow.DefaultCellStyle.BackColor = Me.gInactiveRowColor
                    dgvCourseSubSubject.CurrentRow.Cells(cxSubject).ReadOnly = True
                    dgvCourseSubSubject.CurrentRow.Cells(cxMaxScore).ReadOnly = True
                    dgvCourseSubSubject.CurrentRow.Cells(cxSlOrder).ReadOnly = False
                    dgvCourseSubSubject.CurrentRow.Cells(cxSlNo).Value = Val(dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index - 1).Cells(cxSlNo).Value) + 1

                End If

            End If
            ' The next row is locked and greyed while it has no subject id, so rows are filled one
            ' after another.
            If dgvCourseSubSubject.CurrentRow.Index <> dgvCourseSubSubject.RowCount - 1 AndAlso dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index + 1).Cells(cxSubjectId).Value = vbNullString Then
                dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index + 1).ReadOnly = True
                dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index + 1).DefaultCellStyle.BackColor = Me.gInactiveRowColor
            End If

            ' A row flagged as existing stays read-only except for its order column, whatever the
            ' branch above did.
            If dgvCourseSubSubject.CurrentRow.Cells(cxExists).Value = "True" Then
                dgvCourseSubSubject.CurrentRow.ReadOnly = True
                dgvCourseSubSubject.CurrentRow.Cells(cxSlOrder).ReadOnly = False
            End If

            ' The popup hides when the user moves to an earlier row than the one last recorded, or
            ' to a different column. Moving down within the same column keeps it open.
            If dgvCourseSubSubject.CurrentRow.Index < toolGridRowIndex Then
                dgvsub.Visible = False
                Me.dgvCourseSubSubject.Focus()
            ElseIf dgvCourseSubSubject.CurrentCell.ColumnIndex <> toolGridColIndex Then
                dgvsub.Visible = False
                Me.dgvCourseSubSubject.Focus()
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    Private Sub dgvCourseSubjectTool_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvCourseSubSubject.CellLeave
        Try
            Dim cmd As New OleDbCommand
            Dim strStudent As String = 0
            ' Stores the position of the cell being left, which the next CellEnter compares
            ' against.
            toolGridRowIndex = dgvCourseSubSubject.CurrentRow.Index
            toolGridColIndex = dgvCourseSubSubject.CurrentCell.ColumnIndex
            If dgvCourseSubSubject.CurrentRow.Index <> 0 Then
                If dgvCourseSubSubject.Rows(dgvCourseSubSubject.CurrentRow.Index).Cells(cxSubjectId).Value = vbNullString Then

                End If
            End If

            If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                ' Text typed in the subject cell without a chosen subject id is dropped, together
                ' with the order value.
                If dgvCourseSubSubject.CurrentRow.Cells(cxSubjectId).Value Is Nothing Or dgvCourseSubSubject.CurrentRow.Cells(cxSubjectId).Value Is System.DBNull.Value Then
                    dgvCourseSubSubject.CurrentRow.Cells(cxSubject).Value = Nothing
                    dgvCourseSubSubject.CurrentRow.Cells(cxSlOrder).Value = Nothing
                Else
                    ' The name is read again from USASubjectMaster by id. ExecuteScalar needs
                    ' conSchool open, and this command runs outside any transaction.
                    strQry = "Select SubjectName from USASubjectMaster Where SubjectId=" & dgvCourseSubSubject.CurrentRow.Cells(cxSubjectId).Value
                    cmd = New OleDbCommand(strQry, conSchool)
                    dgvCourseSubSubject.CurrentRow.Cells(cxSubject).Value = cmd.ExecuteScalar()
                    ' A duplicate subject clears the name, id and order of the row just left, and
                    ' leaves that cell selected.
                    If isExistsSubject(dgvCourseSubSubject.CurrentRow.Cells(cxSubjectId).Value, dgvCourseSubSubject.CurrentRow.Index) Then
                        uMsgE("Sub Subject already added")
                        dgvCourseSubSubject.ClearSelection()
                        dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSubject).Selected = True
                        dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSubject).Value = Nothing
                        dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSubjectId).Value = Nothing
                        dgvCourseSubSubject.Rows(toolGridRowIndex).Cells(cxSlOrder).Value = Nothing
                        dgvCourseSubSubject.Focus()
                    End If
                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Scans every row except index and returns True at the first non-empty id equal to toolId.
    ''' With ids 5, 8 and a blank, toolId 8 gives True from index 0 and False from index 1.
    ''' </summary>
    Private Function isExistsSubject(toolId As Integer, index As Integer) As Boolean
        Dim blnExist As Boolean = False

        For i As Integer = 0 To dgvCourseSubSubject.RowCount - 1
            If Not dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value = Nothing Then
                If i <> index Then
                    If toolId = dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value Then
                        Return True
                    End If
                End If
            End If
        Next
        blnExist = False
        Return blnExist
    End Function
    Private Sub dgvCourseSubjectTool_EditingControlShowing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvCourseSubSubject.EditingControlShowing

        Try
            ' The grid reuses one editing TextBox across cells. So every handler is removed before
            ' the ones for this column are added; otherwise handlers would pile up and fire more
            ' than once. tb, tbMaxMark and tabTag are all that same control.
            dgvsub.Visible = False
            Dim tb As TextBox = DirectCast(e.Control, TextBox)
            Dim tbMaxMark As TextBox = DirectCast(e.Control, TextBox)

            Dim tabTag As TextBox = DirectCast(e.Control, TextBox)

            RemoveHandler tb.TextChanged, AddressOf txtBoxTool_TextChanged
            RemoveHandler tb.KeyDown, AddressOf txtBoxTool_KeyDown
            RemoveHandler tb.Leave, AddressOf txtBoxTool_Leave

            RemoveHandler tbMaxMark.KeyPress, AddressOf txtBoxMaxMark_KeyPress

            RemoveHandler tbMaxMark.Leave, AddressOf txtBoxMaxMark_Leave
            RemoveHandler tbMaxMark.TextChanged, AddressOf txtBoxMaxMark_TextChanged

            If dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSubject Then
                AddHandler tb.TextChanged, AddressOf txtBoxTool_TextChanged
                AddHandler tb.KeyDown, AddressOf txtBoxTool_KeyDown
                AddHandler tb.Leave, AddressOf txtBoxTool_Leave
            ElseIf dgvCourseSubSubject.CurrentCell.ColumnIndex = cxMaxScore Then
                tbMaxMark.ReadOnly = False
                tbMaxMark.MaxLength = 3
                AddHandler tbMaxMark.KeyPress, AddressOf txtBoxMaxMark_KeyPress
                AddHandler tbMaxMark.TextChanged, AddressOf txtBoxMaxMark_TextChanged
                AddHandler tbMaxMark.Leave, AddressOf txtBoxMaxMark_Leave
            ElseIf dgvCourseSubSubject.CurrentCell.ColumnIndex = cxSlOrder Then
                tbMaxMark.ReadOnly = False
                tbMaxMark.MaxLength = 2
                AddHandler tbMaxMark.KeyPress, AddressOf txtBoxMaxMark_KeyPress
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtBoxTool_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim dgvFound As System.Drawing.Rectangle
            Dim dtTool As New DataTable
            Dim strIDs As String = ""
            Dim index As Integer = dgvCourseSubSubject.CurrentRow.Index

            ' Collects the subject ids of every other row, for example "5,8", so the suggestions
            ' leave out subjects already in the grid.
            For i As Integer = 0 To dgvCourseSubSubject.Rows.Count - 1
                If i <> index Then
                    If dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value <> vbNullString Then
                        If strIDs = "" Then
                            strIDs += dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value.ToString
                        Else
                            strIDs += "," + dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value.ToString
                        End If
                    End If
                End If
            Next

            Dim dtContent As New DataTable
            ' Finds the subject that the selected course subject itself uses in part gcnstPart1Id,
            ' so it can be left out of the list too.
            dtContent = getDataTable("SELECT USACourseSubject.SubjectId" & vbCrLf &
                                     "                                        FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
                                     "                                        WHERE (((USACourseSubject.CourseSubjectId)=" & Me.cboSubject.SelectedValue & ") AND ((USACoursePart.CourseId)=" & Me.cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "));", conSchool)

            If strIDs = "" Then
                If dtContent.Rows.Count > 0 Then
                    ' Lists active subjects, meaning status other than 'O', whose names start with
                    ' the typed text, ordered by name. The typed text goes through strSQL before
                    ' the % wildcard is added.
                    strQry = "SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName" & vbCrLf &
                             "                                FROM USASubjectMaster" & vbCrLf &
                             "                                WHERE (((USASubjectMaster.SubjectId)<>" & dtContent.Rows(0).Item("SubjectId") & " ) AND ((USASubjectMaster.[SubjectName]) Like " & strSQL(sender.Text & "%") & ") AND ((USASubjectMaster.SubjectStatus)<>'O'))" & vbCrLf &
                             "                                ORDER BY USASubjectMaster.SubjectName;"
                End If
            Else
                If dtContent.Rows.Count > 0 Then
                    strQry = "SELECT SubjectId, SubjectName FROM USASubjectMaster Where SubjectId not in (" + strIDs + "," & dtContent.Rows(0).Item("SubjectId") & ") AND ((USASubjectMaster.SubjectStatus)<>'O') AND SubjectName like " & strSQL(sender.Text & "%") & " order by SubjectName"
                End If
            End If

            dtTool = getDataTable(strQry, conSchool)
            dgvsub.DataSource = dtTool
            With dgvCourseSubSubject
                ' The popup goes just below the current cell. The cell rectangle is relative to
                ' the grid, so the grid's own offset is added: a cell at (120, 40), 22 high, in a
                ' grid at (10, 80) puts the popup at left 130, top 142.
                dgvFound = .GetCellDisplayRectangle(.CurrentCell.ColumnIndex, .CurrentRow.Index, True)
                dgvsub.Left = dgvFound.Left + .Left
                dgvsub.Top = dgvFound.Top + dgvFound.Height + .Top
            End With
            ' The id column stays bound but hidden, so only names are shown.
            dgvsub.Columns(cxPopToolId).Visible = False
            ' With no matching subjects the popup is hidden rather than shown empty.
            If dtTool.Rows.Count = 0 Then
                dgvsub.Visible = False
            Else
                dgvsub.Visible = True
            End If
            dgvListAutoHeight(dgvCourseSubSubject)
            ' Called on every keystroke, so typing in the last row always adds a blank row below
            ' it.
            addLastRow()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Adds up popup row heights and stops once the total passes the grid's height, so the popup
    ''' can overshoot by one row. With a 100-high grid and rows 22 high, the total goes 22, 44, 66,
    ''' 88, 110, then stops at 110. An empty popup gets height 0.
    ''' </summary>
    Private Sub dgvListAutoHeight(ByVal grid As DataGridView)
        Dim h As Long = 0
        Dim r As DataGridViewRow
        For Each r In dgvsub.Rows
            If h > grid.Height Then Exit For
            h += r.Height
        Next
        dgvsub.Height = h
    End Sub


    Private Sub addLastRow()
        ' A row is added only when the current row is the last one, so the grid never gains more
        ' than one blank row at a time.
        If dgvCourseSubSubject.CurrentRow.Index = dgvCourseSubSubject.Rows.Count - 1 Then
            dgvCourseSubSubject.Rows.Add()
        End If
    End Sub

End Class
