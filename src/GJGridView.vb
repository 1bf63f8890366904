Imports System.Windows.Forms
Public Class GJGridView
    Inherits DataGridView

    ''' <summary>
    ''' Position Enter moves from: set by ProcessCmdKey, then advanced in place by getNextCellIndex,
    ''' so both must be captured before that call.
    ''' </summary>
    Dim currentColIndex As Integer
    Dim CurrentRowIndex As Integer
    ''' <summary>
    ''' -1 turns arrow suppression off; otherwise, while this column is current, Up and Down go to
    ''' CellKeyDown instead of moving rows.
    ''' </summary>
    Private _SupressDownKeyColumnIndex As Integer = -1
    Public Property SupressDownKeyColumnIndex As Integer
        Get
            Return _SupressDownKeyColumnIndex
        End Get
        Set(value As Integer)
            _SupressDownKeyColumnIndex = value
        End Set
    End Property
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Enter Then
            ' Enter reaches here only when no row is current, because ProcessCmdKey consumes it
            ' otherwise; suppressing the press stops any character from it.
            e.SuppressKeyPress = True
        End If
        ' Any key reaching here clears the suppression, so a value set through the property lasts
        ' only until the next key down.
        SupressDownKeyColumnIndex = -1
        MyBase.OnKeyDown(e)

    End Sub
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If IsNothing(CurrentRow) = False Then
            If Keys.Enter = keyData Then
                currentColIndex = Me.CurrentCell.ColumnIndex
                CurrentRowIndex = Me.CurrentRow.Index
                ' RaiseEvent invokes the stored delegate directly, so it is raised only when a
                ' handler exists; handlers run before the move is worked out, from the position
                ' already captured.
                If IsNothing(CType(Me.Events("onEnterKeyDown"), EventHandler)) = False Then
                    RaiseEvent EnterKeyDown(Me, Nothing)
                End If
                getNextCellIndex()
                ' -1 means no visible, editable column exists, so the cell stays put; True is
                ' returned either way, which stops the default Enter handling.
                If currentColIndex <> -1 Then
                    Me.CurrentCell = Me.Rows(CurrentRowIndex).Cells(currentColIndex)
                End If
                Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    ''' <summary>
    ''' Returns nothing; it updates the two index fields. Example: five columns, column 1 read-only,
    ''' on row 2 of 10: Enter from column 0 gives column 2, and from column 4 gives column 0 of row
    ''' 3. The wrapping branches advance the row only when it is neither the new row nor the last
    ''' row, so on those rows Enter wraps within the same row.
    ''' </summary>
    Private Function getNextCellIndex() As Integer
        If CurrentRowIndex = Me.Rows.Count - 1 And CurrentRow.IsNewRow = False And Not Me.Rows.Count = CurrentRow.Index + 1 Then
            CurrentRowIndex = CurrentRowIndex + 1
        End If
        If currentColIndex = Me.ColumnCount - 1 Then
            If CurrentRow.IsNewRow = False And Not CurrentRowIndex = Rows.Count - 1 Then CurrentRowIndex = CurrentRowIndex + 1
            currentColIndex = CheckCellStatus(0)
        Else
            currentColIndex = CheckCellStatus(currentColIndex + 1)
            If currentColIndex = -1 Then
                If CurrentRow.IsNewRow = False And Not Rows.Count = CurrentRow.Index + 1 Then CurrentRowIndex = CurrentRowIndex + 1
                currentColIndex = CheckCellStatus(0)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the first column from colIndex rightward that is visible and not read-only at column
    ''' level, else -1; if the range is empty the loop never runs and the default 0 comes back.
    ''' </summary>
    Private Function CheckCellStatus(ByVal colIndex As Integer) As Integer
        Dim i As Integer
        For i = colIndex To Me.Columns.Count - 1
            If Me.Columns(i).Visible = True And Me.Columns(i).ReadOnly = False Then
                CheckCellStatus = i
                Exit Function
            End If
            CheckCellStatus = -1
        Next
    End Function
    ''' <summary>
    ''' Up and Down on the suppressed column skip base navigation and go to CellKeyDown handlers,
    ''' returning the default False; any other key or column clears the suppression first.
    ''' </summary>
    Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
        If Not IsNothing(CurrentRow) Then
            If Me.CurrentCell.ColumnIndex = _SupressDownKeyColumnIndex And (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down) Then
                If Not IsNothing(CType(Me.Events("OnCellKeyDown"), EventHandler)) Then
                    RaiseEvent CellKeyDown(Me, e)
                End If
            Else
                _SupressDownKeyColumnIndex = -1
                ProcessDataGridViewKey = MyBase.ProcessDataGridViewKey(e)
            End If
        Else
            ProcessDataGridViewKey = MyBase.ProcessDataGridViewKey(e)
        End If
    End Function
    Public Custom Event CellKeyDown As EventHandler
        AddHandler(ByVal value As EventHandler)
            Me.Events.AddHandler("OnCellKeyDown", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            Me.Events.RemoveHandler("OnCellKeyDown", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As KeyEventArgs)
            CType(Me.Events("OnCellKeyDown"), EventHandler).Invoke(sender, e)
        End RaiseEvent
    End Event
    Public Custom Event RowDelete As EventHandler
        AddHandler(ByVal value As EventHandler)
            Me.Events.AddHandler("OnRowDelete", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            Me.Events.RemoveHandler("OnRowDelete", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            CType(Me.Events("OnRowDelete"), EventHandler).Invoke(sender, e)
        End RaiseEvent
    End Event
    Public Custom Event EnterKeyDown As EventHandler
        AddHandler(ByVal value As EventHandler)
            Me.Events.AddHandler("onEnterKeyDown", value)
        End AddHandler
        RemoveHandler(ByVal value As EventHandler)
            Me.Events.RemoveHandler("onEnterKeyDown", value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            CType(Me.Events("onEnterKeyDown"), EventHandler).Invoke(sender, e)
        End RaiseEvent
    End Event
End Class
