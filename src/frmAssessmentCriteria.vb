' Maintains the assessment criteria held in the USACriteriaMaster table through one text box, a
' read-only grid listing every criterion by name, and Save, Edit, Delete and Refresh buttons. The
' fields editMode and CriteriaId carry the chosen record from loading (a grid double-click, or the
' select dialog through gSelectReturnId) to saving or deleting. refreshForm puts both back to new
' mode and -1 and reloads the grid after each save, delete or refresh. Every write is validated
' first: ids of 100 or less count as predefined and can't be changed or deleted, and names must be
' non-blank and unique.
Option Explicit On
Imports System.Data.OleDb
Public Class frmAssessmentCriteria

    Const cnstFormCaption As String = "Assessment Criteria"
    ''' <summary>
    ''' Grid column positions; they must follow the header order passed to uDgdfillHeader in
    ''' initGrid.
    ''' </summary>
    Const cxCriteriaId As Byte = 0
    Const cxSlNo As Byte = 1
    Const cxAssessmentCriteria As Byte = 2

    ''' <summary>
    ''' False means the next save inserts a new row; True means it updates the row in CriteriaId.
    ''' The duplicate-name check also excludes that row when True.
    ''' </summary>
    Dim editMode As Boolean
    Dim cmd As New SqlClient.SqlCommand
    ''' <summary>
    ''' Replaced by a fresh query result each time fillGrid runs.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Holds -1 while nothing is selected; refreshForm resets it to -1.
    ''' </summary>
    Dim CriteriaId As Long 'To identify locally the Criteria has been selected

#Region "Form Related Code"
    ''' <summary>
    ''' initForm runs before refreshForm, so the form's icon and focus are set before the mode, the
    ''' grid and the button permissions are reset.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
        txtAssementCriteria.Select()
    End Sub

    ''' <summary>
    ''' Returns the form to new mode and then rebuilds the grid from the database. It also re-reads
    ''' the Save and Delete permissions, so an Edit permission set earlier by a load is replaced.
    ''' </summary>
    Private Sub refreshForm()
        CriteriaId = -1
        editMode = changeMode(Me, cnstFormCaption, False)
        uTxtClear(txtAssementCriteria)
        clrGrid()
        fillGrid()
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' Clears the columns as well as the rows, so initGrid must rebuild the headers. The id column
    ''' is made read-only here because initGrid only locks the other two.
    ''' </summary>
    Private Sub clrGrid()
        With dvgAssemntCriteria
            .Columns.Clear()
            .Rows.Clear()
            initGrid()
            .Rows.Add()
            .Columns(cxSlNo).ReadOnly = True
            .Columns(cxCriteriaId).ReadOnly = True
            .Columns(cxAssessmentCriteria).ReadOnly = True
        End With
    End Sub

    Private Sub loadCriteriafromGrid()
        ' Padding rows carry no serial number, so this test skips them; only filled rows, numbered
        ' from 1, load a record.
        If dvgAssemntCriteria.CurrentRow.Cells(cxSlNo).Value <> 0 Then
            editMode = changeMode(Me, cnstFormCaption, True)
            CriteriaId = dvgAssemntCriteria.CurrentRow.Cells(cxCriteriaId).Value
            txtAssementCriteria.Text = dvgAssemntCriteria.CurrentRow.Cells(cxAssessmentCriteria).Value
            txtAssementCriteria.Focus()
            ' Once a record is loaded, Save follows the edit permission instead of the save
            ' permission.
            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub

    Private Sub initGrid()
        With dvgAssemntCriteria
            uDgdfillHeader(dvgAssemntCriteria, {"CriteriaId", "Sl.No.", cnstFormCaption})
            uDgdSetColumnWidthAuto(dvgAssemntCriteria, {0, 1, 4.5})
            udgdColumnAlign(dvgAssemntCriteria, DataGridViewContentAlignment.MiddleCenter, {cxSlNo})
            udgdColumnAlign(dvgAssemntCriteria, DataGridViewContentAlignment.MiddleLeft, {cxAssessmentCriteria})
            udgdColumnNotSortable(dvgAssemntCriteria, {cxCriteriaId, cxSlNo, cxAssessmentCriteria})
            dvgAssemntCriteria.ColumnHeadersDefaultCellStyle.Font = New Font(DefaultFont, FontStyle.Bold)
            .Columns(cxSlNo).ReadOnly = True
            .Columns(cxAssessmentCriteria).ReadOnly = True
        End With
    End Sub

    ''' <summary>
    ''' The grid is padded to 20 rows so it looks full, and a row is added for each record beyond
    ''' that. With 25 criteria, rows 0 to 19 are reused, five rows are appended, and Sl.No. runs 1
    ''' to 25. Sl.No. is the position in name order, not the CriteriaId.
    ''' </summary>
    Private Sub fillGrid()
        dt = New DataTable
        Dim strSql As String = ""
        strSql = "SELECT CriteriaId,CriteriaName FROM USACriteriaMaster order by CriteriaName"
        dt = getDataTable(strSql, Nothing, Nothing)
        Dim d As Integer
        With dvgAssemntCriteria
            .Rows.Clear()
            .Rows.Add(20)
            For d = 0 To dt.Rows.Count - 1
                If d >= .Rows.Count Then
                    .Rows.Add()
                End If
                .Rows(d).Cells(cxSlNo).Value = d + 1
                .Rows(d).Cells(cxCriteriaId).Value = dt.Rows(d)("CriteriaId")
                .Rows(d).Cells(cxAssessmentCriteria).Value = dt.Rows(d)("CriteriaName").ToString
            Next
        End With
    End Sub

    ''' <summary>
    ''' In new mode a fresh id is fetched and added, and the row is written with an empty condition.
    ''' In edit mode only CriteriaName is written, for the row matching the current CriteriaId.
    ''' </summary>
    Private Sub save()
        Dim Criteria As New Hashtable
        Criteria.Add("CriteriaName", strSQL(txtAssementCriteria.Text))

        If Not editMode Then
            CriteriaId = getNewUnreservedId("CriteriaId", "USACriteriaMaster", conSchool, Nothing)
            Criteria.Add("CriteriaId", CriteriaId)
            saveRecords("USACriteriaMaster", Criteria, "", conSchool, Nothing)
        Else
            saveRecords("USACriteriaMaster", Criteria, "CriteriaId=" & CriteriaId, conSchool, Nothing)
        End If
    End Sub

    Private Function isValidSave() As Boolean
        ' And evaluates both sides, but in new mode editMode is False, so the -1 held in
        ' CriteriaId never triggers this message.
        If CriteriaId <= 100 And editMode Then
            uMsgE("Modification is not possible for predefined Assessment Criteria")
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtAssementCriteria.Text) Then
            uMsgI("Enter Assessment Criteria")
            Return False
        ElseIf isExistingCriteriaName(txtAssementCriteria.Text) Then
            uMsgE("Assessment Criteria already exists")
            txtAssementCriteria.Clear()
            txtAssementCriteria.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses a positional ? parameter, as OleDb binds by order rather than by the given name. In
    ''' edit mode the record being edited is excluded, so saving it under its own unchanged name
    ''' passes. When no row matches, ExecuteScalar returns Nothing, which does not equal 1, so the
    ''' result is False.
    ''' </summary>
    Private Function isExistingCriteriaName(ByVal criteriaName As String) As Boolean
        Dim sql As String = "SELECT 1 FROM USACriteriaMaster Where CriteriaName=?"
        If editMode Then
            sql = sql & " AND CriteriaId<>" & CriteriaId
        End If
        Using cmdCheck As New OleDbCommand(sql, conSchool)
            cmdCheck.Parameters.AddWithValue("@CriteriaName", criteriaName)
            If cmdCheck.ExecuteScalar = 1 Then
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' Checks any table for a row matching a caller-supplied condition. In edit mode it excludes
    ''' the current CriteriaId, the same way as isExistingCriteriaName; the default 1=1 matches any
    ''' row.
    ''' </summary>
    Public Function isExistingCriteria(ByVal strTableName As String, Optional ByVal strWhereClause As String = "1=1") As Boolean
        Dim cmd As New OleDbCommand
        If Not editMode Then
            strWhereClause = strWhereClause
        Else
            strWhereClause = strWhereClause & " AND CriteriaId<>" & CriteriaId
        End If
        Dim sql As String = ("SELECT 1 FROM " & strTableName & " Where " & strWhereClause)
        cmd = New OleDbCommand(sql, conSchool)

        If cmd.ExecuteScalar = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets up the shared frmSelect dialog to list CriteriaName from USACriteriaMaster in name
    ''' order, placed relative to this form, and shows it modally. The caller reads gSelectReturnId
    ''' after it closes.
    ''' </summary>
    Private Sub SelectCriteria()
        With frmSelect
            .LoadSelectDet("CriteriaId", "CriteriaName", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "USACriteriaMaster"
            .currOrderBy = "CriteriaName"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 8
            .currTop = Me.Location.Y + 98
            .currConn = conSchool
            .currWhere = "1=1"
            .currFormHW(340, 477)
            .currCapName1 = cnstFormCaption
            .currColWidth(3, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Removes the row with the current CriteriaId; isValidDelete must pass first, so a record is
    ''' loaded and its id is above 100.
    ''' </summary>
    Private Sub delete()
        deleteRecords("USACriteriaMaster", "CriteriaId=" & CriteriaId, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Delete needs a loaded record in edit mode, and that record must not be a predefined one (id
    ''' of 100 or less).
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If editMode = False Then
            uMsgD("in 'New' Mode")
            txtAssementCriteria.Focus()
            Return False
        ElseIf editMode Then
            If CriteriaId <= 100 Then
                uMsgE("Deletion is not possible for predefined Assessment Criteria")
                Return False
            Else
                Return True
            End If
        End If
        Return True
    End Function
#End Region

#Region "Form Event"    

    Private Sub frmAssessmentCriteria_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        init()
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' After a successful write, refreshForm returns the form to new mode, so the next save creates
    ''' a new criterion. The Catch resets the cursor in case an exception interrupts the wait
    ''' cursor.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            If isValidSave() Then
                Me.Cursor = Cursors.WaitCursor
                save()
                refreshForm()
                Me.Cursor = Cursors.Default
                txtAssementCriteria.Focus()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Try
            SelectCriteria()
            ' -1 means the dialog closed without a selection, and the form stays as it was.
            If gSelectReturnId <> -1 Then
                loadCriteria(gSelectReturnId)
                txtAssementCriteria.Focus()
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reads one record by id. If the id no longer exists, the text, the mode and CriteriaId are
    ''' left unchanged.
    ''' </summary>
    Private Sub loadCriteria(ByVal currentID As Long)
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter
        Dim ds As New DataSet
        Dim sql As String
        sql = "SELECT CriteriaId,CriteriaName FROM USACriteriaMaster WHERE CriteriaId= " & currentID
        cmd = New OleDbCommand(sql, conSchool)
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        If ds.Tables(0).Rows.Count > 0 Then ' If record exists
            txtAssementCriteria.Text = ds.Tables(0).Rows(0)("CriteriaName")

            CriteriaId = ds.Tables(0).Rows(0)("CriteriaId")
            editMode = changeMode(Me, cnstFormCaption, True)

            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.EditAction)
        End If
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            txtAssementCriteria.Focus()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            ' AndAlso shows the confirmation prompt only after validation has passed.
            If isValidDelete() AndAlso uMsgBoxDelete(cnstFormCaption, cnstFormCaption) Then
                Me.Cursor = Cursors.WaitCursor
                delete()
                refreshForm()
                txtAssementCriteria.Focus()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, cnstFormCaption)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A double-click on any cell loads the current row, whichever column was clicked.
    ''' </summary>
    Private Sub dvgAssemntCriteria_CellDoubleClick_1(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgAssemntCriteria.CellDoubleClick
        Try
            loadCriteriafromGrid()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtAssementCriteria_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAssementCriteria.KeyDown
        Try
            ' Enter moves focus to the Save button; it does not save by itself.
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region


End Class
