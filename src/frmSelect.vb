' Shows a pick-list form that queries one table through OleDb and returns the numeric first column
' of the row the user chooses. The caller fills the public curr* settings before showing the form:
' the connection, the table, the where text, the column expressions (through LoadSelectDet),
' captions, widths (through currColWidth), the size (through currFormHW) and the position. On
' Load, loadDetails builds the SQL, fills the grid, then captions it, sizes it and lines up the
' filter boxes. Each edit in a filter box stores its text as a condition and reruns loadDetails,
' so the grid is re-queried on every keystroke. Enter or a double-click writes the chosen id to
' gSelectReturnId and closes the form, and closing clears every setting.
Imports System.Data.OleDb
Public Class frmSelect
    ''' <summary>
    ''' The adapter, data set, command and view are replaced with new objects on every loadDetails
    ''' call. The grid is bound to the newest view.
    ''' </summary>
    Private da As OleDbDataAdapter
    Private ds As DataSet
    Private cmd As OleDbCommand
    Private dv As DataView
    ''' <summary>
    ''' Selects the LIKE pattern style. False gives a prefix match ("abc%"). True gives a contains
    ''' match ("%abc%").
    ''' </summary>
    Public IsExtendedSearch As Boolean
    ''' <summary>
    ''' Column widths for grid columns 1 to 10. They are set by currColWidth and passed to
    ''' uDgdSetColumnWidthAuto after every reload. They are assigned from Double, so fractional
    ''' inputs are rounded to Integer.
    ''' </summary>
    Private width1 As Integer
    Private width2 As Integer
    Private width3 As Integer
    Private width4 As Integer
    Private width5 As Integer
    Private width6 As Integer
    Private width7 As Integer
    Private width8 As Integer
    Private width9 As Integer
    Private width10 As Integer
    '   Declaration Block
    Public currID As String
    ''' <summary>
    ''' SQL expressions for select columns 1 to 10, inserted into the statement verbatim. currDesc1
    ''' is also the default and dynamic sort column. currDescN is the column filtered by
    ''' currConditionN.
    ''' </summary>
    Public currDesc1 As String
    Public currDesc2 As String
    Public currDesc3 As String
    Public currDesc4 As String
    Public currDesc5 As String
    Public currDesc6 As String
    Public currDesc7 As String
    Public currDesc8 As String
    Public currDesc9 As String
    Public currDesc10 As String
    ''' <summary>
    ''' Filter text typed into txtName1 to txtName10, one value per column. An empty string adds no
    ''' LIKE clause for that column.
    ''' </summary>
    Public currCondition1 As String
    Public currCondition2 As String
    Public currCondition3 As String
    Public currCondition4 As String
    Public currCondition5 As String
    Public currCondition6 As String
    Public currCondition7 As String
    Public currCondition8 As String
    Public currCondition9 As String
    Public currCondition10 As String
    ''' <summary>
    ''' Placed verbatim after " From ", so it may also hold a join expression.
    ''' </summary>
    Public currTable As String
    ''' <summary>
    ''' Applied to the form's Top and Left in Load, before the query runs.
    ''' </summary>
    Public currTop As Long
    Public currLeft As Long
    Public currSource As String
    ''' <summary>
    ''' Connection used by every query. DataAdapter.Fill opens a closed connection and closes it
    ''' again afterwards, so the caller does not need to open it.
    ''' </summary>
    Public currConn As New OleDb.OleDbConnection
    ''' <summary>
    ''' Always appended after " Where ", so it must hold a complete condition such as "1=1". The
    ''' LIKE clauses are ANDed after it.
    ''' </summary>
    Public currWhere As String
    ''' <summary>
    ''' How many filter boxes currColCount shows and aligns. Only values 1 to 10 change the boxes;
    ''' any other value leaves them as they are.
    ''' </summary>
    Public currCols As Integer
    ''' <summary>
    ''' Full ORDER BY text. When empty, loadDetails sorts by currDesc1, currDesc2.
    ''' </summary>
    Public currOrderBy As String
    ''' <summary>
    ''' Header captions for grid columns 1 to 10. Column 0 is always captioned "Id" by currColCap.
    ''' </summary>
    Public currCapName1 As String
    Public currCapName2 As String
    Public currCapName3 As String
    Public currCapName4 As String
    Public currCapName5 As String
    Public currCapName6 As String
    Public currCapName7 As String
    Public currCapName8 As String
    Public currCapName9 As String
    Public currCapName10 As String
    ''' <summary>
    ''' When True, any filter edit sets currOrderBy to currDesc1 before the reload. The override
    ''' then stays in place until initCurr runs.
    ''' </summary>
    Public dynamicSorting As Boolean

    ''' <summary>
    ''' Sets the id and description column expressions in one call. The default "''" is a SQL
    ''' empty-string literal, so each unused slot still produces a valid select expression.
    ''' </summary>
    Public Sub LoadSelectDet(Optional pcurrID As String = "''",
                         Optional pcurrDesc1 As String = "''",
                         Optional pcurrDesc2 As String = "''",
                         Optional pcurrDesc3 As String = "''",
                         Optional pcurrDesc4 As String = "''",
                         Optional pcurrDesc5 As String = "''",
                         Optional pcurrDesc6 As String = "''",
                         Optional pcurrDesc7 As String = "''",
                         Optional pcurrDesc8 As String = "''",
                         Optional pcurrDesc9 As String = "''",
                         Optional pcurrDesc10 As String = "''"
                         )
        ' Other settings such as table, where text and captions are not touched here. They are
        ' assigned through the public fields directly.
        currID = pcurrID
        currDesc1 = pcurrDesc1
        currDesc2 = pcurrDesc2
        currDesc3 = pcurrDesc3
        currDesc4 = pcurrDesc4
        currDesc5 = pcurrDesc5
        currDesc6 = pcurrDesc6
        currDesc7 = pcurrDesc7
        currDesc8 = pcurrDesc8
        currDesc9 = pcurrDesc9
        currDesc10 = pcurrDesc10
    End Sub
    ''' <summary>
    ''' Stores the widths that loadDetails passes to uDgdSetColumnWidthAuto. The widths are only
    ''' applied on the next query, not immediately.
    ''' </summary>
    Public Sub currColWidth(Optional ByVal Name1 As Double = 0,
                            Optional ByVal Name2 As Double = 0,
                            Optional ByVal Name3 As Double = 0,
                            Optional ByVal Name4 As Double = 0,
                            Optional ByVal Name5 As Double = 0,
                            Optional ByVal Name6 As Double = 0,
                            Optional ByVal Name7 As Double = 0,
                            Optional ByVal Name8 As Double = 0,
                            Optional ByVal Name9 As Double = 0,
                            Optional ByVal Name10 As Double = 0)
        width1 = Name1
        width2 = Name2
        width3 = Name3
        width4 = Name4
        width5 = Name5
        width6 = Name6
        width7 = Name7
        width8 = Name8
        width9 = Name9
        width10 = Name10
    End Sub
    ''' <summary>
    ''' Sizes the form and fits the grid inside it. With the defaults, 4575 by 7035, the grid
    ''' becomes 4540 high and 7027 wide. The 35 and 8 leave room for the form's border and title
    ''' bar.
    ''' </summary>
    Public Sub currFormHW(Optional ByVal frmH As Integer = 4575,
                            Optional ByVal frmW As Integer = 7035)
        Me.Height = frmH
        Me.Width = frmW
        dgdSelect.Height = Me.Height - 35
        dgdSelect.Width = Me.Width - 8
    End Sub
    ''' <summary>
    ''' Builds and runs the SELECT from the current settings, then rebinds and re-lays-out the grid.
    ''' The statement always has exactly 11 columns: the id plus 10 descriptions, with '' for any
    ''' empty slot. That fixed shape lets currColCap and currColCount index grid columns 0 to 10
    ''' without checking. For example, with currID="Id", currDesc1="Name", currDesc2="City", the
    ''' rest empty, currTable="T", currWhere="1=1" and currCondition1="Sm" in prefix mode, the SQL
    ''' is "SELECT Id,Name,City,'','','','','','','','' From T Where 1=1 AND Name Like ?  Order By
    ''' Name , City" with the parameter "Sm%".
    ''' </summary>
    Private Sub loadDetails()
        Dim currSQL As String
        ' Holds the LIKE values in the same order as the ? placeholders are appended. OleDb binds
        ' parameters by position, so the two sequences must stay in step.
        Dim likeValues As New List(Of String)

        ' currID and currDesc1 are inserted without an empty check, so both must be set before the
        ' form loads.
        currSQL = "SELECT " & currID & "," & currDesc1

        ' An empty slot becomes the literal '' rather than being dropped. This keeps the column
        ' count at 11 and keeps later column indexes stable.
        If currDesc2 <> "" Then
            currSQL = currSQL & "," & currDesc2
        Else
            currSQL = currSQL & ",''"
        End If
        If currDesc3 <> "" Then
            currSQL = currSQL & "," & currDesc3
        Else
            currSQL = currSQL & ",''"
        End If
        If currDesc4 <> "" Then
            currSQL = currSQL & "," & currDesc4
        Else
            currSQL = currSQL & ",''"
        End If
        If currDesc5 <> "" Then
            currSQL = currSQL & "," & currDesc5
        Else
            currSQL = currSQL & ",''"
        End If
        If currDesc6 <> "" Then
            currSQL = currSQL & "," & currDesc6
        Else
            currSQL = currSQL & ",''"
        End If
        If currDesc7 <> "" Then
            currSQL = currSQL & "," & currDesc7
        Else
            currSQL = currSQL & ",''"
        End If
        If currDesc8 <> "" Then
            currSQL = currSQL & "," & currDesc8
        Else
            currSQL = currSQL & ",''"
        End If
        If currDesc9 <> "" Then
            currSQL = currSQL & "," & currDesc9
        Else
            currSQL = currSQL & ",''"
        End If
        If currDesc10 <> "" Then
            currSQL = currSQL & "," & currDesc10
        Else
            currSQL = currSQL & ",''"
        End If

        ' currWhere is required here. Each active filter below is joined to it with AND.
        currSQL = currSQL & " From " & currTable & " Where " & currWhere
        '   Append Current Condition
        If IsExtendedSearch = False Then
            ' Prefix mode: "Sm" becomes "Sm%", which matches values that start with the typed
            ' text.
            If Not currCondition1 = "" Then currSQL = currSQL & " AND " & currDesc1 & " Like ? " : likeValues.Add(currCondition1 & "%")
            If Not currCondition2 = "" Then currSQL = currSQL & " AND " & currDesc2 & " Like ? " : likeValues.Add(currCondition2 & "%")
            If Not currCondition3 = "" Then currSQL = currSQL & " AND " & currDesc3 & " Like ? " : likeValues.Add(currCondition3 & "%")
            If Not currCondition4 = "" Then currSQL = currSQL & " AND " & currDesc4 & " Like ? " : likeValues.Add(currCondition4 & "%")
            If Not currCondition5 = "" Then currSQL = currSQL & " AND " & currDesc5 & " Like ? " : likeValues.Add(currCondition5 & "%")
            If Not currCondition6 = "" Then currSQL = currSQL & " AND " & currDesc6 & " Like ? " : likeValues.Add(currCondition6 & "%")
            If Not currCondition7 = "" Then currSQL = currSQL & " AND " & currDesc7 & " Like ? " : likeValues.Add(currCondition7 & "%")
            If Not currCondition8 = "" Then currSQL = currSQL & " AND " & currDesc8 & " Like ? " : likeValues.Add(currCondition8 & "%")
            If Not currCondition9 = "" Then currSQL = currSQL & " AND " & currDesc9 & " Like ? " : likeValues.Add(currCondition9 & "%")
            If Not currCondition10 = "" Then currSQL = currSQL & " AND " & currDesc10 & " Like ? " : likeValues.Add(currCondition10 & "%")
        Else
            ' Extended mode: "Sm" becomes "%Sm%", which matches the typed text anywhere in the
            ' value.
            If Not currCondition1 = "" Then currSQL = currSQL & " AND " & currDesc1 & " Like ? " : likeValues.Add("%" & currCondition1 & "%")
            If Not currCondition2 = "" Then currSQL = currSQL & " AND " & currDesc2 & " Like ? " : likeValues.Add("%" & currCondition2 & "%")
            If Not currCondition3 = "" Then currSQL = currSQL & " AND " & currDesc3 & " Like ? " : likeValues.Add("%" & currCondition3 & "%")
            If Not currCondition4 = "" Then currSQL = currSQL & " AND " & currDesc4 & " Like ? " : likeValues.Add("%" & currCondition4 & "%")
            If Not currCondition5 = "" Then currSQL = currSQL & " AND " & currDesc5 & " Like ? " : likeValues.Add("%" & currCondition5 & "%")
            If Not currCondition6 = "" Then currSQL = currSQL & " AND " & currDesc6 & " Like ? " : likeValues.Add("%" & currCondition6 & "%")
            If Not currCondition7 = "" Then currSQL = currSQL & " AND " & currDesc7 & " Like ? " : likeValues.Add("%" & currCondition7 & "%")
            If Not currCondition8 = "" Then currSQL = currSQL & " AND " & currDesc8 & " Like ? " : likeValues.Add("%" & currCondition8 & "%")
            If Not currCondition9 = "" Then currSQL = currSQL & " AND " & currDesc9 & " Like ? " : likeValues.Add("%" & currCondition9 & "%")
            If Not currCondition10 = "" Then currSQL = currSQL & " AND " & currDesc10 & " Like ? " : likeValues.Add("%" & currCondition10 & "%")
        End If

        ' Without an explicit order, rows are sorted by the first two description columns. If
        ' currDesc2 is empty, this inserts an empty expression after the comma.
        If Not currOrderBy = "" Then
            currSQL = currSQL & " Order by " & currOrderBy
        Else
            currSQL = currSQL & " Order By " & currDesc1 & " , " & currDesc2
        End If
        ' Open Recordset:
        cmd = New OleDbCommand(currSQL, currConn)
        ' The "?" name is only a label. Each value is bound to the next placeholder in the order
        ' it was added.
        For Each likeValue As String In likeValues
            cmd.Parameters.AddWithValue("?", likeValue)
        Next
        Me.da = New OleDbDataAdapter(cmd)
        Me.ds = New DataSet
        ' Fill runs the query and creates ds.Tables(0) from the result, even when no rows match.
        da.Fill(ds)
        ' An empty filter and empty sort show every loaded row in query order. OriginalRows shows
        ' rows as they were loaded.
        Me.dv = New DataView(ds.Tables(0), "", "", DataViewRowState.OriginalRows)
        dgdSelect.DataSource = dv

        ' Captions are set after binding because the grid's columns are generated from the bound
        ' view. The captions are reapplied on every reload because a rebind can regenerate the
        ' columns.
        Call currColCap(currCapName1, currCapName2, currCapName3, currCapName4, currCapName5, currCapName6, currCapName7, currCapName8, currCapName9, currCapName10)
        uDgdSetColumnWidthAuto(dgdSelect, 0, width1, width2, width3, width4, width5, width6, width7, width8, width9, width10)
        ' Runs after the widths are applied, because it copies each grid column's final width onto
        ' the matching filter box.
        currColCount(currCols)
    End Sub
    ''' <summary>
    ''' Returns the id of row rIndex and closes the form. A row index of -1, such as a header
    ''' double-click, is ignored. A first-column value whose Val is 0 is also ignored, so the form
    ''' stays open. For example, a cell holding "42" sets gSelectReturnId to 42.
    ''' </summary>
    Private Sub ExportDetails(ByVal rIndex As Integer)
        Dim sourceName As String

        With dgdSelect
            If rIndex <> -1 Then
                If Val(.Item(0, rIndex).Value) <> 0 Then
                    sourceName = currSource
                    ' Val reads the leading number from the cell text, so "42abc" gives 42. CLng
                    ' then stores it as a Long.
                    gSelectReturnId = CLng(Val(.Item(0, rIndex).Value))
                    Me.Close()
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Captions columns 0 to 10. It relies on loadDetails always producing 11 columns, since a
    ''' missing index would throw.
    ''' </summary>
    Private Sub currColCap(Optional ByVal colCapName1 As String = "",
                           Optional ByVal colCapName2 As String = "",
                           Optional ByVal colCapName3 As String = "",
                           Optional ByVal colCapName4 As String = "",
                           Optional ByVal colCapName5 As String = "",
                           Optional ByVal colCapName6 As String = "",
                           Optional ByVal colCapName7 As String = "",
                           Optional ByVal colCapName8 As String = "",
                           Optional ByVal colCapName9 As String = "",
                           Optional ByVal colCapName10 As String = "")
        With dgdSelect
            .Columns(0).HeaderText = "Id"
            .Columns(1).HeaderText = colCapName1
            .Columns(2).HeaderText = colCapName2
            .Columns(3).HeaderText = colCapName3
            .Columns(4).HeaderText = colCapName4
            .Columns(5).HeaderText = colCapName5
            .Columns(6).HeaderText = colCapName6
            .Columns(7).HeaderText = colCapName7
            .Columns(8).HeaderText = colCapName8
            .Columns(9).HeaderText = colCapName9
            .Columns(10).HeaderText = colCapName10
        End With
    End Sub
    ''' <summary>
    ''' Shows the first TotCols filter boxes and places them over grid columns 1 to TotCols. Each
    ''' box takes the width of its column. Box k's Left is the sum of boxes 1 to k-1 plus k+1
    ''' pixels. TotCols arrives as a String converted from currCols, and each comparison converts it
    ''' back to a number.
    ''' </summary>
    Private Sub currColCount(ByVal TotCols As String)
        ' Branches 1 to 3 explicitly hide the boxes up to txtName4. Higher-numbered boxes are not
        ' changed in those branches.
        If TotCols = 1 Then
            txtName1.Visible = True
            txtName2.Visible = False
            txtName3.Visible = False
            txtName4.Visible = False
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName1.Left = dgdSelect.Left
            txtName1.Top = 4
        ElseIf TotCols = 2 Then
            txtName1.Visible = True
            txtName2.Visible = True
            txtName3.Visible = False
            txtName4.Visible = False
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName2.Width = dgdSelect.Columns(2).Width
            txtName1.Left = dgdSelect.Left
            ' The running sum starts at zero, not at dgdSelect.Left. For example, if column 1 is
            ' 100 wide, txtName2.Left is 103.
            txtName2.Left = txtName1.Width + 3
            txtName1.Top = 4
            txtName2.Top = 4
        ElseIf TotCols = 3 Then
            txtName1.Visible = True
            txtName2.Visible = True
            txtName3.Visible = True
            txtName4.Visible = False
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName2.Width = dgdSelect.Columns(2).Width
            txtName3.Width = dgdSelect.Columns(3).Width
            txtName1.Left = dgdSelect.Left
            txtName2.Left = txtName1.Width + 3
            ' For example, with column widths of 100 and 80, txtName3.Left is 100 + 80 + 4 = 184.
            ' Each later box adds one more pixel of spacing.
            txtName3.Left = txtName1.Width + txtName2.Width + 4
            txtName1.Top = 4
            txtName2.Top = 4
            txtName3.Top = 4
        ElseIf TotCols = 4 Then
            txtName1.Visible = True
            txtName2.Visible = True
            txtName3.Visible = True
            txtName4.Visible = True
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName2.Width = dgdSelect.Columns(2).Width
            txtName3.Width = dgdSelect.Columns(3).Width
            txtName4.Width = dgdSelect.Columns(4).Width
            txtName1.Left = dgdSelect.Left
            txtName2.Left = txtName1.Width + 3
            txtName3.Left = txtName1.Width + txtName2.Width + 4
            ' Same pattern with a spacing of 5, so widths 100, 80 and 60 put txtName4 at 245.
            txtName4.Left = txtName1.Width + txtName2.Width + txtName3.Width + 5
            txtName1.Top = 4
            txtName2.Top = 4
            txtName3.Top = 4
            txtName4.Top = 4
        ElseIf TotCols = 5 Then
            txtName1.Visible = True
            txtName2.Visible = True
            txtName3.Visible = True
            txtName4.Visible = True
            txtName5.Visible = True
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName2.Width = dgdSelect.Columns(2).Width
            txtName3.Width = dgdSelect.Columns(3).Width
            txtName4.Width = dgdSelect.Columns(4).Width
            txtName5.Width = dgdSelect.Columns(5).Width
            txtName1.Left = dgdSelect.Left
            txtName2.Left = txtName1.Width + 3
            txtName3.Left = txtName1.Width + txtName2.Width + 4
            txtName4.Left = txtName1.Width + txtName2.Width + txtName3.Width + 5
            txtName5.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + 6
            txtName1.Top = 4
            txtName2.Top = 4
            txtName3.Top = 4
            txtName4.Top = 4
            txtName5.Top = 4
        ElseIf TotCols = 6 Then
            txtName1.Visible = True
            txtName2.Visible = True
            txtName3.Visible = True
            txtName4.Visible = True
            txtName5.Visible = True
            txtName6.Visible = True
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName2.Width = dgdSelect.Columns(2).Width
            txtName3.Width = dgdSelect.Columns(3).Width
            txtName4.Width = dgdSelect.Columns(4).Width
            txtName5.Width = dgdSelect.Columns(5).Width
            txtName6.Width = dgdSelect.Columns(6).Width
            txtName1.Left = dgdSelect.Left
            txtName2.Left = txtName1.Width + 3
            txtName3.Left = txtName1.Width + txtName2.Width + 4
            txtName4.Left = txtName1.Width + txtName2.Width + txtName3.Width + 5
            txtName5.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + 6
            txtName6.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + 7
            txtName1.Top = 4
            txtName2.Top = 4
            txtName3.Top = 4
            txtName4.Top = 4
            txtName5.Top = 4
            txtName6.Top = 4
        ElseIf TotCols = 7 Then
            txtName1.Visible = True
            txtName2.Visible = True
            txtName3.Visible = True
            txtName4.Visible = True
            txtName5.Visible = True
            txtName6.Visible = True
            txtName7.Visible = True
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName2.Width = dgdSelect.Columns(2).Width
            txtName3.Width = dgdSelect.Columns(3).Width
            txtName4.Width = dgdSelect.Columns(4).Width
            txtName5.Width = dgdSelect.Columns(5).Width
            txtName6.Width = dgdSelect.Columns(6).Width
            txtName7.Width = dgdSelect.Columns(7).Width
            txtName1.Left = dgdSelect.Left
            txtName2.Left = txtName1.Width + 3
            txtName3.Left = txtName1.Width + txtName2.Width + 4
            txtName4.Left = txtName1.Width + txtName2.Width + txtName3.Width + 5
            txtName5.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + 6
            txtName6.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + 7
            txtName7.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + 8
            txtName1.Top = 4
            txtName2.Top = 4
            txtName3.Top = 4
            txtName4.Top = 4
            txtName5.Top = 4
            txtName6.Top = 4
            txtName7.Top = 4
        ElseIf TotCols = 8 Then
            txtName1.Visible = True
            txtName2.Visible = True
            txtName3.Visible = True
            txtName4.Visible = True
            txtName5.Visible = True
            txtName6.Visible = True
            txtName7.Visible = True
            txtName8.Visible = True
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName2.Width = dgdSelect.Columns(2).Width
            txtName3.Width = dgdSelect.Columns(3).Width
            txtName4.Width = dgdSelect.Columns(4).Width
            txtName5.Width = dgdSelect.Columns(5).Width
            txtName6.Width = dgdSelect.Columns(6).Width
            txtName7.Width = dgdSelect.Columns(7).Width
            txtName8.Width = dgdSelect.Columns(8).Width
            txtName1.Left = dgdSelect.Left
            txtName2.Left = txtName1.Width + 3
            txtName3.Left = txtName1.Width + txtName2.Width + 4
            txtName4.Left = txtName1.Width + txtName2.Width + txtName3.Width + 5
            txtName5.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + 6
            txtName6.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + 7
            txtName7.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + 8
            txtName8.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + txtName7.Width + 9
            txtName1.Top = 4
            txtName2.Top = 4
            txtName3.Top = 4
            txtName4.Top = 4
            txtName5.Top = 4
            txtName6.Top = 4
            txtName7.Top = 4
            txtName8.Top = 4
        ElseIf TotCols = 9 Then
            txtName1.Visible = True
            txtName2.Visible = True
            txtName3.Visible = True
            txtName4.Visible = True
            txtName5.Visible = True
            txtName6.Visible = True
            txtName7.Visible = True
            txtName8.Visible = True
            txtName9.Visible = True
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName2.Width = dgdSelect.Columns(2).Width
            txtName3.Width = dgdSelect.Columns(3).Width
            txtName4.Width = dgdSelect.Columns(4).Width
            txtName5.Width = dgdSelect.Columns(5).Width
            txtName6.Width = dgdSelect.Columns(6).Width
            txtName7.Width = dgdSelect.Columns(7).Width
            txtName8.Width = dgdSelect.Columns(8).Width
            txtName9.Width = dgdSelect.Columns(9).Width
            txtName1.Left = dgdSelect.Left
            txtName2.Left = txtName1.Width + 3
            txtName3.Left = txtName1.Width + txtName2.Width + 4
            txtName4.Left = txtName1.Width + txtName2.Width + txtName3.Width + 5
            txtName5.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + 6
            txtName6.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + 7
            txtName7.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + 8
            txtName8.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + txtName7.Width + 9
            txtName9.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + txtName7.Width + txtName8.Width + 10
            txtName1.Top = 4
            txtName2.Top = 4
            txtName3.Top = 4
            txtName4.Top = 4
            txtName5.Top = 4
            txtName6.Top = 4
            txtName7.Top = 4
            txtName8.Top = 4
            txtName9.Top = 4
        ElseIf TotCols = 10 Then
            txtName1.Visible = True
            txtName2.Visible = True
            txtName3.Visible = True
            txtName4.Visible = True
            txtName5.Visible = True
            txtName6.Visible = True
            txtName7.Visible = True
            txtName8.Visible = True
            txtName9.Visible = True
            txtName10.Visible = True
            txtName1.Width = dgdSelect.Columns(1).Width
            txtName2.Width = dgdSelect.Columns(2).Width
            txtName3.Width = dgdSelect.Columns(3).Width
            txtName4.Width = dgdSelect.Columns(4).Width
            txtName5.Width = dgdSelect.Columns(5).Width
            txtName6.Width = dgdSelect.Columns(6).Width
            txtName7.Width = dgdSelect.Columns(7).Width
            txtName8.Width = dgdSelect.Columns(8).Width
            txtName9.Width = dgdSelect.Columns(9).Width
            txtName10.Width = dgdSelect.Columns(10).Width
            txtName1.Left = dgdSelect.Left
            txtName2.Left = txtName1.Width + 3
            txtName3.Left = txtName1.Width + txtName2.Width + 4
            txtName4.Left = txtName1.Width + txtName2.Width + txtName3.Width + 5
            txtName5.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + 6
            txtName6.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + 7
            txtName7.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + 8
            txtName8.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + txtName7.Width + 9
            txtName9.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + txtName7.Width + txtName8.Width + 10
            txtName10.Left = txtName1.Width + txtName2.Width + txtName3.Width + txtName4.Width + txtName5.Width + txtName6.Width + txtName7.Width + txtName8.Width + txtName9.Width + 11
            txtName1.Top = 4
            txtName2.Top = 4
            txtName3.Top = 4
            txtName4.Top = 4
            txtName5.Top = 4
            txtName6.Top = 4
            txtName7.Top = 4
            txtName8.Top = 4
            txtName9.Top = 4
            txtName10.Top = 4
        End If
    End Sub
    ''' <summary>
    ''' Clears the query, caption, width and sorting settings so the next opening of the form starts
    ''' from nothing. IsExtendedSearch, currTop, currLeft and currConn are not reset and keep their
    ''' values.
    ''' </summary>
    Private Sub initCurr()
        currID = ""
        currDesc1 = ""
        currDesc2 = ""
        currDesc3 = ""
        currDesc4 = ""
        currDesc5 = ""
        currDesc6 = ""
        currDesc7 = ""
        currDesc8 = ""
        currDesc9 = ""
        currDesc10 = ""
        currCondition1 = ""
        currCondition2 = ""
        currCondition3 = ""
        currCondition4 = ""
        currCondition5 = ""
        currCondition6 = ""
        currCondition7 = ""
        currCondition8 = ""
        currCondition9 = ""
        currCondition10 = ""
        currCapName1 = ""
        currCapName2 = ""
        currCapName3 = ""
        currCapName4 = ""
        currCapName5 = ""
        currCapName6 = ""
        currCapName7 = ""
        currCapName8 = ""
        currCapName9 = ""
        currCapName10 = ""
        currTable = ""
        currSource = ""
        currWhere = ""
        currCols = 0
        currOrderBy = ""
        dynamicSorting = False
        width1 = 0
        width2 = 0
        width3 = 0
        width4 = 0
        width5 = 0
        width6 = 0
        width7 = 0
        width8 = 0
        width9 = 0
        width10 = 0
    End Sub
    ''' <summary>
    ''' Moves the grid selection one row up or down and scrolls that row to the top. The index
    ''' checks stop at the first and last row. It reads SelectedRows.Item(0), so it needs a selected
    ''' row; without one, the access throws and the calling handler's Try reports it.
    ''' </summary>
    Private Sub upDown(kCode As Integer)
        Dim cFocus As Integer

        With dgdSelect
            Select Case kCode
                Case Keys.Up
                    If .SelectedRows.Item(0).Index > 0 Then
                        ' DataGridViewElementStates.None places no state restriction, so this
                        ' returns the row directly above.
                        cFocus = .Rows.GetPreviousRow(.SelectedRows.Item(0).Index, DataGridViewElementStates.None)
                        .Rows(cFocus).Selected = True
                        .FirstDisplayedScrollingRowIndex = cFocus
                    End If
                ' Any key other than Up or Down matches no case and does nothing.
                Case Keys.Down
                    If .SelectedRows.Item(0).Index < .RowCount - 1 Then
                        cFocus = .Rows.GetNextRow(.SelectedRows.Item(0).Index, DataGridViewElementStates.None)
                        .Rows(cFocus).Selected = True
                        .FirstDisplayedScrollingRowIndex = cFocus
                    End If
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Clears every setting and disposes the form once it closes. A caller therefore has to set the
    ''' fields again before each use.
    ''' </summary>
    Private Sub frmSelect_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        initCurr()
        Call MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Escape closes the form without touching gSelectReturnId, so the -1 set in Load remains.
    ''' </summary>
    Private Sub frmSelect_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Positions the form, runs the first query, then sets gSelectReturnId to -1. The -1 lets the
    ''' caller detect a close with no row chosen.
    ''' </summary>
    Private Sub frmSelect_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Left = currLeft
        Me.Top = currTop

        Call loadDetails()
        gSelectReturnId = -1
    End Sub

    ''' <summary>
    ''' Enter picks the selected row. Every other key is passed to upDown, so the arrow keys in the
    ''' first filter box move the grid selection. The other filter boxes do not do this.
    ''' </summary>
    Private Sub txtName1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName1.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                '   Load Details
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            Else
                upDown(e.KeyCode)
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Replaces a typed quote, "[" or "]" with the null character, so the box does not receive it
    ''' and it never reaches the LIKE value.
    ''' </summary>
    Private Sub txtName1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName1.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Stores the box text as the column 1 condition and re-queries on every change. An empty box
    ''' removes the column 1 filter. Focus is set back to the box after the grid is rebound so
    ''' typing can continue.
    ''' </summary>
    Private Sub txtName1_TextChanged(sender As Object, e As System.EventArgs) Handles txtName1.TextChanged
        Try
            If Not txtName1.Text = "" Then
                currCondition1 = txtName1.Text
            Else
                currCondition1 = ""
            End If
            ' dynamicSorting always sorts by currDesc1, whichever box changed. The same line
            ' appears in every filter handler.
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName1.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Only Enter is handled in this box. The arrow keys are not passed to upDown.
    ''' </summary>
    Private Sub txtName2_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName2.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Blocks the same three characters as txtName1, so no filter box can place them in a pattern.
    ''' </summary>
    Private Sub txtName2_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName2.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Filters on currDesc2, which is grid column 2. The sort under dynamicSorting is still
    ''' currDesc1.
    ''' </summary>
    Private Sub txtName2_TextChanged(sender As Object, e As System.EventArgs) Handles txtName2.TextChanged
        Try
            If Not txtName2.Text = "" Then
                currCondition2 = txtName2.Text
            Else
                currCondition2 = ""
            End If
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName2.Focus()

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter returns the selected row's id, as in the other filter boxes.
    ''' </summary>
    Private Sub txtName3_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName3.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtName3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName3.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Filters on currDesc3, which is grid column 3. Each keystroke reruns the full query.
    ''' </summary>
    Private Sub txtName3_TextChanged(sender As Object, e As System.EventArgs) Handles txtName3.TextChanged
        Try
            If Not txtName3.Text = "" Then
                currCondition3 = txtName3.Text
            Else
                currCondition3 = ""
            End If
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName3.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub txtName4_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName4.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtName4_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName4.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Filters on currDesc4, which is grid column 4. Conditions in the other boxes stay in effect
    ''' and are ANDed together.
    ''' </summary>
    Private Sub txtName4_TextChanged(sender As Object, e As System.EventArgs) Handles txtName4.TextChanged
        Try
            If Not txtName4.Text = "" Then
                currCondition4 = txtName4.Text
            Else
                currCondition4 = ""
            End If
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName4.Focus()

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtName5_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName5.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtName5_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName5.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Filters on currDesc5, which is grid column 5. The box is shown only when currCols is 5 or
    ''' more.
    ''' </summary>
    Private Sub txtName5_TextChanged(sender As Object, e As System.EventArgs) Handles txtName5.TextChanged
        Try
            If Not txtName5.Text = "" Then
                currCondition5 = txtName5.Text
            Else
                currCondition5 = ""
            End If
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName5.Focus()

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtName6_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName6.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtName6_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName6.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Filters on currDesc6, which is grid column 6. It follows the same reload and refocus steps
    ''' as txtName1.
    ''' </summary>
    Private Sub txtName6_TextChanged(sender As Object, e As System.EventArgs) Handles txtName6.TextChanged
        Try
            If Not txtName6.Text = "" Then
                currCondition6 = txtName6.Text
            Else
                currCondition6 = ""
            End If
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName6.Focus()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtName7_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName7.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtName7_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName7.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Filters on currDesc7, which is grid column 7.
    ''' </summary>
    Private Sub txtName7_TextChanged(sender As Object, e As System.EventArgs) Handles txtName7.TextChanged
        Try
            If Not txtName7.Text = "" Then
                currCondition7 = txtName7.Text
            Else
                currCondition7 = ""
            End If
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName7.Focus()

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtName8_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName8.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtName8_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName8.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Filters on currDesc8, which is grid column 8.
    ''' </summary>
    Private Sub txtName8_TextChanged(sender As Object, e As System.EventArgs) Handles txtName8.TextChanged
        Try
            If Not txtName8.Text = "" Then
                currCondition8 = txtName8.Text
            Else
                currCondition8 = ""
            End If
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName8.Focus()

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtName9_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName9.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtName9_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName9.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Filters on currDesc9, which is grid column 9.
    ''' </summary>
    Private Sub txtName9_TextChanged(sender As Object, e As System.EventArgs) Handles txtName9.TextChanged
        Try
            If Not txtName9.Text = "" Then
                currCondition9 = txtName9.Text
            Else
                currCondition9 = ""
            End If
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName9.Focus()

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtName10_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtName10.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub txtName10_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtName10.KeyPress
        Try
            If e.KeyChar.ToString = "'" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "[" Then
                e.KeyChar = ""
            ElseIf e.KeyChar.ToString = "]" Then
                e.KeyChar = ""
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Filters on currDesc10, the last slot and grid column 10.
    ''' </summary>
    Private Sub txtName10_TextChanged(sender As Object, e As System.EventArgs) Handles txtName10.TextChanged
        Try
            If Not txtName10.Text = "" Then
                currCondition10 = txtName10.Text
            Else
                currCondition10 = ""
            End If
            If dynamicSorting = True Then currOrderBy = currDesc1
            Call loadDetails()
            txtName10.Focus()

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A double-click on the column header gives RowIndex -1, which ExportDetails ignores. The
    ''' RowCount check skips an empty result.
    ''' </summary>
    Private Sub dgdSelect_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgdSelect.CellDoubleClick
        If dgdSelect.RowCount > 0 Then
            Call ExportDetails(e.RowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Enter in the grid picks the selected row, the same way Enter does in the filter boxes.
    ''' </summary>
    Private Sub dgdSelect_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dgdSelect.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                If dgdSelect.RowCount > 0 Then
                    Call ExportDetails(dgdSelect.SelectedRows.Item(0).Index)
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
