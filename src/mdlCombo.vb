' Fills a ComboBox from an OLE DB query whose rows carry an Id value column and a DDD display
' column. Optional marker rows are put in front with UNION ALL from the table Alls: --SELECT--
' (-99999), All (-9999), (Custom...) (-9998), (Blank) (-9997) and (NonBlanks) (-9996). Each marker
' appears once for every row in Alls, and its SortOrder equals its id. ucboFillBySort and
' ucbofillAdvanced differ in how they order data rows against these markers. The small helpers
' reset a combo to no selection or to the All row, or clear it on the Delete key.
Imports System.Data.OleDb
Module mdlCombo
    Public Sub ucboFillBySort(ByVal strBoundColumn As String, _
                            ByVal strlistField As String, _
                            ByVal strTable As String, _
                            ByVal cbo As ComboBox, _
                            ByVal conval As OleDbConnection, _
                            Optional ByVal isAddAll As Boolean = False, Optional ByVal isAddCustom As Boolean = False, _
                            Optional ByVal isAddSelect As Boolean = True, _
                            Optional ByVal isAddBlank As Boolean = False, Optional ByVal isAddNonBlank As Boolean = False, _
                            Optional ByVal SortOrderField As String = "2", Optional ByVal SortType As String = "Asc", _
                            Optional ByVal SortOrderFieldNotInDBC As String = "", Optional tranObj As OleDbTransaction = Nothing)
        Dim stringSQL As String
        Dim dval As DataSet
        Dim cmdval As OleDbCommand
        Dim adapter As OleDbDataAdapter

        If SortOrderFieldNotInDBC = "" Then
            ' Data rows get SortOrder -1. SortOrderField is pasted in twice, here as a select
            ' expression and again as the secondary ORDER BY term, so it must be valid SQL in both
            ' places.
            stringSQL = "SELECT " & strCSV(strBoundColumn & " as Id", strlistField & " as DDD") & " ,-1 AS SortOrder ,"
            stringSQL = stringSQL & SortOrderField & " as dataSortOrderField FROM " & strTable 'to apply the sort order that options are correct
            ' Each flag prepends its row to the text, so the nesting order does not matter; the
            ' final ORDER BY decides the order in the list.
            If isAddAll = True Then
                stringSQL = "SELECT " & "-9999" & " AS Id, 'All' AS DDD, " & "-9999" & " AS SortOrder ,'" & "-9999" & "' as dataSortOrderField FROM Alls UNION ALL " & stringSQL
            End If
            If isAddCustom = True Then
                stringSQL = "SELECT " & "-9998" & " AS Id,'(Custom...)' AS DDD, " & "-9998" & " AS SortOrder,'" & "-9998" & "' as dataSortOrderField FROM Alls UNION ALL " & stringSQL
            End If
            If isAddBlank = True Then
                stringSQL = "SELECT " & "-9997" & " AS Id,'(Blank)' AS DDD, " & "-9997" & " AS SortOrder,'" & "-9997" & "' as dataSortOrderField FROM Alls UNION ALL " & stringSQL
            End If
            If isAddNonBlank = True Then
                stringSQL = "SELECT " & "-9996" & " AS Id,'(NonBlanks)' AS DDD, " & "-9996" & " AS SortOrder,'" & "-9996" & "' as dataSortOrderField FROM Alls UNION ALL " & stringSQL
            End If
            If isAddSelect = True Then
                stringSQL = "SELECT " & "-99999" & " AS Id,'--SELECT--' AS DDD, " & "-99999" & " AS SortOrder,'" & "-99999" & "' as dataSortOrderField FROM Alls UNION ALL " & stringSQL
            End If
            ' Ascending SortOrder lists -99999 (--SELECT--) first, then -9999, -9998, -9997 and
            ' -9996, then the data rows at -1. Ties among data rows are broken by SortOrderField
            ' in SortType.
            stringSQL = "SELECT Id,DDD FROM (" & stringSQL & ") as Qry ORDER BY SortOrder ASC"
            stringSQL = stringSQL & "," & SortOrderField & " " & SortType
        Else
            ' Here the caller's expression becomes SortOrder itself, and the outer query sorts by
            ' val(SortOrder) in SortType. Markers and data therefore share one ordering, and with
            ' Desc the markers, being most negative, come last.
            stringSQL = "SELECT " & strCSV(strBoundColumn & " as Id", strlistField & " as DDD") & " ,"
            stringSQL = stringSQL & SortOrderFieldNotInDBC & " AS SortOrder  FROM " & strTable 'to apply the sort order that options are correct
            If isAddAll = True Then
                stringSQL = "SELECT " & "-9999" & " AS Id, 'All' AS DDD, " & "-9999" & " AS SortOrder  FROM Alls UNION ALL " & stringSQL
            End If
            If isAddCustom = True Then
                stringSQL = "SELECT " & "-9998" & " AS Id,'(Custom...)' AS DDD, " & "-9998" & " AS SortOrder FROM Alls UNION ALL " & stringSQL
            End If
            If isAddBlank = True Then
                stringSQL = "SELECT " & "-9997" & " AS Id,'(Blank)' AS DDD, " & "-9997" & " AS SortOrder FROM Alls UNION ALL " & stringSQL
            End If
            If isAddNonBlank = True Then
                stringSQL = "SELECT " & "-9996" & " AS Id,'(NonBlanks)' AS DDD, " & "-9996" & " AS SortOrder FROM Alls UNION ALL " & stringSQL
            End If
            If isAddSelect = True Then
                stringSQL = "SELECT " & "-99999" & " AS Id,'--SELECT--' AS DDD, " & "-99999" & " AS SortOrder FROM Alls UNION ALL " & stringSQL
            End If
            stringSQL = "SELECT Id,DDD FROM (" & stringSQL & ") as Qry ORDER BY val(SortOrder) " & SortType
        End If

        ' An OleDbCommand on a connection with an open transaction must be given that transaction,
        ' so tranObj is passed through when supplied.
        If tranObj Is Nothing Then
            cmdval = New OleDbCommand(stringSQL, conval)
        Else
            cmdval = New OleDbCommand(stringSQL, conval, tranObj)
        End If
        adapter = New OleDbDataAdapter(cmdval)
        dval = New DataSet
        adapter.Fill(dval)

        ' DataSource is cleared before Items.Clear because Items cannot be changed while the combo
        ' is data-bound.
        cbo.DataSource = Nothing
        cbo.Items.Clear()
        cbo.DataSource = dval.Tables(0)
        cbo.DisplayMember = "DDD"
        cbo.ValueMember = "Id"

        cmdval.Dispose()
        adapter.Dispose()
        dval.Dispose()

    End Sub
    Public Sub ucbofillAdvanced(ByVal strBoundColumn As String, _
                                ByVal strlistField As String, _
                                ByVal strTable As String, _
                                ByVal cbo As ComboBox, _
                                ByVal conStr As OleDbConnection, _
                                Optional ByVal isAddAll As Boolean = False, _
                                 Optional ByVal isAddCustom As Boolean = False _
                                , Optional ByVal isAddBlank As Boolean = False, Optional ByVal isAddNonBlank As Boolean = False _
                                , Optional ByVal SortOrderField As String = "''", Optional ByVal SortType As String = "Asc")

        Dim stringSQL As String

        ' A UNION takes its column names from its first SELECT. Here strCSV gets no aliases, so
        ' when no marker row is added, strBoundColumn and strlistField must themselves produce
        ' columns named Id and DDD for the outer query to resolve.
        stringSQL = "SELECT " & strCSV(strBoundColumn, strlistField) & " ,-1 AS SortOrder ,"
        stringSQL = stringSQL & SortOrderField & " as dataSortOrderField FROM " & strTable
        If isAddAll = True Then
            ' The All row's text comes from the Description column of Alls rather than a fixed
            ' label, and this variant offers no --SELECT-- row.
            stringSQL = "SELECT -9999 AS Id, Description AS DDD, -9999 AS SortOrder ,'-9999' as dataSortOrderField FROM Alls UNION ALL " & stringSQL
        End If
        If isAddCustom = True Then
            stringSQL = "SELECT -9998 AS Id,'(Custom...)' AS DDD, -9998 AS SortOrder,'-9998' as dataSortOrderField FROM Alls UNION ALL " & stringSQL
        End If
        If isAddBlank = True Then
            stringSQL = "SELECT -9997 AS Id,'(Blanks)' AS DDD, -9997 AS SortOrder,'-9997' as dataSortOrderField FROM Alls UNION ALL " & stringSQL
        End If
        If isAddNonBlank = True Then
            stringSQL = "SELECT -9996 AS Id,'(NonBlanks)' AS DDD, -9996 AS SortOrder,'-9996' as dataSortOrderField FROM Alls UNION ALL " & stringSQL
        End If
        ' The default SortOrderField "''" is an empty string literal. With it the secondary sort
        ' is ",2"; otherwise it is the dataSortOrderField alias.
        stringSQL = "SELECT Id,DDD,SortOrder,dataSortOrderField FROM (" & stringSQL & ") as Qry ORDER BY SortOrder"
        If SortOrderField = "''" Then
            stringSQL = stringSQL & ",2 " & SortType
        Else
            stringSQL = stringSQL & ",dataSortOrderField " & SortType
        End If

        Dim cmd As OleDbCommand = New OleDbCommand(stringSQL, conStr)
        Dim adp As OleDbDataAdapter = New OleDbDataAdapter(cmd)
        Dim ds As DataSet = New DataSet
        adp.Fill(ds)

        Dim dv As DataView
        ' The rows are sorted again in memory. The default is SortOrder then DDD. A custom field
        ' sorts by dataSortOrderField alone, so SortOrder no longer keeps the marker rows ahead of
        ' the data.
        If SortOrderField = "''" Then
            dv = New DataView(ds.Tables(0), "", "SortOrder,DDD", DataViewRowState.OriginalRows)
        Else
            dv = New DataView(ds.Tables(0), "", "dataSortOrderField", DataViewRowState.OriginalRows)
        End If
        cbo.DisplayMember = "DDD"
        cbo.ValueMember = "ID"
        ' The bound table is a copy made from the sorted view, so its rows keep the view's order.
        cbo.DataSource = dv.ToTable.Copy

    End Sub

    Public Sub ucboClearIndex(ParamArray cbox() As ComboBox)
        Dim cb As ComboBox

        For Each cb In cbox
            cb.SelectedIndex = -1
        Next
    End Sub
    ''' <summary>
    ''' -9999 selects the All row, which exists only if the combo was filled with isAddAll.
    ''' </summary>
    Public Sub ucboAll(ParamArray cbox() As ComboBox)
        Dim cb As ComboBox

        For Each cb In cbox
            cb.SelectedValue = -9999
        Next
    End Sub
    ''' <summary>
    ''' obj is late-bound and must expose SelectedIndex; any key other than Delete leaves it
    ''' unchanged.
    ''' </summary>
    Public Sub clearcombo(ByVal obj As Object, ByVal keycode As Long)
        If keycode = CShort(Keys.Delete) Then
            obj.SelectedIndex = -1
        End If
    End Sub

End Module
