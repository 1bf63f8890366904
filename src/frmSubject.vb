Imports System.Data.OleDb
''' <summary>
''' Subject master over USASubjectMaster (opened by mnuSubject and by F12 on the subject boxes of
''' frmCourseSubject and frmCourseSubSubject). Ids up to 100 are the predefined subjects frmPatch
''' seeds.
''' </summary>
Public Class frmSubject

#Region "Variables"
    ''' <summary>
    ''' The caption doubles as the permission key for isActionAvailable, the subject name column
    ''' header and the name used in messages.
    ''' </summary>
    Private Const cnstFormCaption As String = "Subject"
    ''' <summary>
    ''' fillGrid pads the grid with this many blank rows, so it looks full even with few subjects.
    ''' </summary>
    Private Const cnstGridMinRows As Byte = 25
    '--Column Index
    Private Const cxSubjectId As Byte = 0
    ''' <summary>
    ''' These indexes must follow the header order given to uDgdfillHeader in initGrid.
    ''' </summary>
    Private Const cxSlNo As Byte = 1
    Private Const cxSubjectName As Byte = 2
    Private Const cxShortName As Byte = 3
    Private Const cxSubjectCode As Byte = 4
    Private Const cxStatus As Byte = 5
    ''' <summary>
    ''' Holds what changeMode returns; saveSubject uses it to choose insert or update, and
    ''' isValidDelete refuses deletes while it is False.
    ''' </summary>
    Dim editMode As Boolean
    ''' <summary>
    ''' Stays -1 until a subject is loaded, so in new mode isExists leaves out only a row whose id
    ''' is -1.
    ''' </summary>
    Dim subjectId As Long
#End Region

#Region "Sub Procedures And Functions"
    ''' <summary>
    ''' initform must run first: refreshform sets cboStatus.SelectedValue and fills columns, which
    ''' need the combo data source and the grid headers in place.
    ''' </summary>
    Private Sub init()
        initform()
        refreshform()
    End Sub

    Private Sub initform()
        showTitleIcon(Me)
        ' N: subject of the course, O: optional subject a student fills with an option, T: an option.
        Dim dtStatus As New DataTable
        dtStatus.Columns.Add("Id", GetType(String))
        dtStatus.Columns.Add("Name", GetType(String))
        dtStatus.Rows.Add("N", "Normal")
        dtStatus.Rows.Add("O", "Optional")
        dtStatus.Rows.Add("T", "Option")
        ' Setting ValueMember to "Id" lets code set and read the single-letter codes while the
        ' user sees the names.
        cboStatus.DataSource = dtStatus
        cboStatus.ValueMember = "Id"
        cboStatus.DisplayMember = "Name"
        initGrid()
    End Sub

    Private Sub refreshform()
        ' Resetting to -1 drops any loaded subject, so the next save inserts.
        subjectId = -1
        fillGrid()
        uTxtClear(txtSubjectName, txtShortName, txtSubjectCode)
        cboStatus.SelectedValue = "N"
        ' Re-enables the fields that loadSubjectDetails disables for predefined subjects.
        uEnableControls(True, txtSubjectName, cboStatus)
        txtSubjectName.Select()
        editMode = changeMode(Me, cnstFormCaption, False)
        ' Save and Delete are re-checked on every reset because loadSubjectDetails swaps Save to
        ' the edit permission.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    Private Sub initGrid()
        ' The subject name column takes cnstFormCaption as its header; the hidden id and status
        ' columns come first and last.
        uDgdfillHeader(dgvSubject, "SubjectId", "Sl.No.", cnstFormCaption, "Short Name", "Code", "Status")
        uDgdSetColumnWidthAuto(dgvSubject, 0, 1, 5, 2, 1, 0)
        udgdColumnAlign(dgvSubject, DataGridViewContentAlignment.MiddleLeft, cxSubjectName, cxShortName)
        udgdColumnAlign(dgvSubject, DataGridViewContentAlignment.MiddleCenter, cxSlNo, cxSubjectCode)
        udgdColumnNotSortable(dgvSubject, cxSlNo, cxSubjectName, cxShortName, cxSubjectCode)
        With dgvSubject
            ' The name column takes up whatever width the other columns leave.
            .Columns(cxSubjectName).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(cxSubjectId).Visible = False
            .Columns(cxStatus).Visible = False
            .RowHeadersVisible = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .ReadOnly = True
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With
    End Sub

    Private Sub fillGrid()
        Dim dt As DataTable = getDataTable("SELECT SubjectId,SubjectName,ShortName,SubjectCode,SubjectStatus FROM USASubjectMaster ORDER BY SubjectName")
        With dgvSubject
            ' Starts from 25 empty rows and fills them from the top. With 10 subjects, 15 blank
            ' rows remain with no id; with 30 subjects, rows 26 to 30 are added inside the loop.
            .Rows.Clear()
            .Rows.Add(cnstGridMinRows)
            For i = 0 To dt.Rows.Count - 1
                If i >= .Rows.Count Then .Rows.Add()
                .Rows(i).Cells(cxSubjectId).Value = dt.Rows(i)("SubjectId")
                ' The serial number is the row's place in name order, not the id.
                .Rows(i).Cells(cxSlNo).Value = i + 1
                .Rows(i).Cells(cxSubjectName).Value = dt.Rows(i)("SubjectName")
                .Rows(i).Cells(cxShortName).Value = dt.Rows(i)("ShortName")
                .Rows(i).Cells(cxSubjectCode).Value = dt.Rows(i)("SubjectCode")
                .Rows(i).Cells(cxStatus).Value = dt.Rows(i)("SubjectStatus")
            Next
        End With
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' True when another subject already has this name (the loaded one is left out in edit mode).
    ''' </summary>
    Private Function isExists(subjectName As String) As Boolean
        ' OleDb binds the ? markers by position, so the parameters must be added in this order.
        ' Editing id 120 "Maths" and saving "Maths" again counts only other rows, giving 0.
        Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM USASubjectMaster WHERE SubjectName=? AND SubjectId<>?", conSchool)
        ' The name is trimmed here, as it is when saved, so " Maths" and "Maths" count as the same
        ' name.
        cmd.Parameters.AddWithValue("@SubjectName", subjectName.Trim)
        cmd.Parameters.AddWithValue("@SubjectId", subjectId)
        Return CLng(cmd.ExecuteScalar) > 0
    End Function

    ''' <summary>
    ''' The duplicate check comes last, so the database is queried only once both required fields
    ''' are filled.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If String.IsNullOrWhiteSpace(txtSubjectName.Text) Then
            uMsgE("Enter Subject")
            txtSubjectName.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtShortName.Text) Then
            uMsgE("Enter Short Name")
            txtShortName.Focus()
            Return False
        ElseIf isExists(txtSubjectName.Text) Then
            uMsgExists(cnstFormCaption)
            txtSubjectName.Clear()
            txtSubjectName.Focus()
            Return False
        End If
        Return True
    End Function

    Private Sub saveSubject()
        ' Maps column names to values for saveRecords. Short name and code are always written;
        ' name and status are added only when allowed.
        Dim hshRecValues As New Collections.Hashtable()
        hshRecValues.Add("ShortName", strSQL(txtShortName.Text.Trim))
        ' A blank code is stored as Nothing rather than an empty string.
        hshRecValues.Add("SubjectCode", If(String.IsNullOrWhiteSpace(txtSubjectCode.Text), Nothing, strSQL(txtSubjectCode.Text.Trim)))
        If Not editMode Then
            ' The new id is taken before the insert and kept in subjectId.
            subjectId = getNewUnreservedId("SubjectId", "USASubjectMaster", conSchool)
            hshRecValues.Add("SubjectId", subjectId)
            hshRecValues.Add("SubjectName", strSQL(txtSubjectName.Text.Trim))
            hshRecValues.Add("SubjectStatus", strSQL(cboStatus.SelectedValue))
            saveRecords("USASubjectMaster", hshRecValues)
        Else
            ' Predefined subjects (ids up to 100) keep their name and status; the code refers to them by id.
            If subjectId > 100 Then
                hshRecValues.Add("SubjectName", strSQL(txtSubjectName.Text.Trim))
                hshRecValues.Add("SubjectStatus", strSQL(cboStatus.SelectedValue))
            End If
            ' The update is limited to the loaded row through a condition built from subjectId.
            saveRecords("USASubjectMaster", hshRecValues, "SubjectId=" & subjectId)
        End If
    End Sub

    ''' <summary>
    ''' Opens the shared frmSelect picker over USASubjectMaster; the chosen id comes back through
    ''' gSelectReturnId, which btnEdit_Click reads.
    ''' </summary>
    Private Sub selectSubject()
        With frmSelect
            ' Only the first columns name real fields; the "''" entries fill the unused slots.
            .LoadSelectDet("SubjectId", "SubjectName", "ShortName", "SubjectCode", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "USASubjectMaster"
            .currOrderBy = "SubjectName"
            .IsExtendedSearch = False
            ' Places the picker relative to this form and sizes it to the grid, so it sits over
            ' the list.
            .currLeft = Me.Location.X + 11
            .currTop = Me.Location.Y + 130
            .currConn = conSchool
            .currWhere = "1=1 "
            .currFormHW(dgvSubject.Height, dgvSubject.Width)
            .currCapName1 = cnstFormCaption
            .currCapName2 = "Short Name"
            .currCapName3 = "Code"
            .currColWidth(4, 2, 1, 0, 0, 0, 0, 0, 0, 0)
            ' Three columns are shown: name, short name and code.
            .currCols = 3
            .ShowDialog()
        End With
    End Sub

    Private Sub loadSubjectDetails(Id As Long)
        ' Clears the form first, so an id that matches no row leaves the form in new mode.
        refreshform()
        Dim cmd As New OleDbCommand("SELECT SubjectName,ShortName,SubjectCode,SubjectStatus FROM USASubjectMaster WHERE SubjectId=?", conSchool)
        cmd.Parameters.AddWithValue("@SubjectId", Id)
        Dim dt As New DataTable
        dt.Load(cmd.ExecuteReader)
        If dt.Rows.Count > 0 Then
            editMode = changeMode(Me, cnstFormCaption, True)
            subjectId = Id
            txtSubjectName.Text = dt.Rows(0)("SubjectName")
            txtShortName.Text = dt.Rows(0)("ShortName")
            ' ToString turns a null code into an empty string.
            txtSubjectCode.Text = dt.Rows(0)("SubjectCode").ToString
            cboStatus.SelectedValue = dt.Rows(0)("SubjectStatus")
            ' Name and status stay locked for ids up to 100, matching saveSubject, which skips
            ' those fields for them.
            uEnableControls(subjectId > 100, txtSubjectName, cboStatus)
            ' In edit mode, Save depends on the edit permission rather than the save permission.
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub

    Private Function isValidDelete() As Boolean
        If Not editMode Then
            uMsgD("in 'New' Mode")
            Return False
        ElseIf subjectId <= 100 Then
            uMsgE("Deletion is not possible for predefined Subject")
            Return False
        End If
        ' Only USACourseSubject is checked for uses before deleting.
        Dim cmd As New OleDbCommand("SELECT COUNT(*) FROM USACourseSubject WHERE SubjectId=?", conSchool)
        cmd.Parameters.AddWithValue("@SubjectId", subjectId)
        If CLng(cmd.ExecuteScalar) > 0 Then
            uMsgE(cnstFormCaption & " already in use")
            Return False
        End If
        Return True
    End Function
#End Region

#Region "Events"
    Private Sub frmSubject_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The cursor is reset on both the success and the error path, so a failed load does
            ' not leave it waiting.
            Cursor = Cursors.WaitCursor
            init()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If isValidSave() Then
                Cursor = Cursors.WaitCursor
                saveSubject()
                ' After a save the form goes back to new mode with a refreshed grid.
                refreshform()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        Try
            selectSubject()
            ' -1 means the picker closed without a choice.
            If gSelectReturnId <> -1 Then
                loadSubjectDetails(gSelectReturnId)
                ' The short name is focused because the name box may be locked for predefined
                ' subjects.
                txtShortName.Focus()
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            ' AndAlso asks for confirmation only after the checks pass.
            If isValidDelete() AndAlso uMsgBoxDelete(cnstFormCaption, "the " & cnstFormCaption) Then
                Cursor = Cursors.WaitCursor
                ' Deletes the loaded subject by the id kept in subjectId.
                deleteRecords("USASubjectMaster", "SubjectId=" & subjectId)
                refreshform()
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, cnstFormCaption)
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshform()
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub dgvSubject_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSubject.CellDoubleClick
        Try
            ' A blank padding row has no id and loads nothing.
            If dgvSubject.CurrentRow IsNot Nothing AndAlso dgvSubject.CurrentRow.Cells(cxSubjectId).Value IsNot Nothing Then
                ' The grid stores the id as an object, and it is converted to Long when passed.
                loadSubjectDetails(dgvSubject.CurrentRow.Cells(cxSubjectId).Value)
            End If
        Catch ex As Exception
            errorTrap(ex.Message)
        End Try
    End Sub

    Private Sub txt_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSubjectName.KeyDown, txtShortName.KeyDown, txtSubjectCode.KeyDown, cboStatus.KeyDown
        ' Enter moves to the next control in tab order and wraps around at the end.
        If e.KeyValue = Keys.Enter Then Me.SelectNextControl(sender, True, True, True, True)
    End Sub
#End Region

End Class
