#Region "Option & Import"

Option Explicit On
Imports System.Data.OleDb

#End Region

''' <summary>
''' Builds SMS message wrappers and works out which dates a contact's occasions fall on inside a
''' schedule window. contentChange reads sender settings from Params and the ordered CustomFormatDet
''' pieces of a format, splitting them around the ContentsId 2 row into startStr, strReplace and
''' endStr. For dates, gridOccLoad takes each occasion row in turn: assgValue loads its columns into
''' class fields, treeOcc picks a case number from which of them are set, occAdd walks the candidate
''' months, years or days, and dayFind computes each date and tests it against the occasion range,
''' the schedule window and the inactive-dates table. In filter mode the first hit keeps a contact
''' in the passed table; in send mode every hit becomes a row of occDataSet. The whole chain passes
''' its state through fields such as occCase, f, gsendSms and schFromDate, so calls on one instance
''' must not overlap.
''' </summary>
Public Class clsDataset

#Region "Dataset Variable Declaration"

    ''' <summary>
    ''' Token grid with one table of Code and Code1 columns; datasetColAdd rebuilds it and content
    ''' fills it with five placeholder rows.
    ''' </summary>
    Public dataSet As New DataSet
    ''' <summary>
    ''' Send-mode result: one row per matching occasion date, holding category, occasion and date.
    ''' It is emptied at the start of every gridOccLoad call.
    ''' </summary>
    Public occDataSet As New DataSet
    ''' <summary>
    ''' Set by treeOcc to a value from 1 to 8, according to which range fields the current occasion
    ''' row has; occAdd and dayFind branch on it.
    ''' </summary>
    Public occCase As Integer
    ''' <summary>
    ''' dayFind sets this to 1 whenever it accepts a date. occAdd returns it in send mode, and
    ''' gridOccLoad resets it to 0 for each contact or occasion.
    ''' </summary>
    Public f As Integer
    Public strMainIndex, strIndex As Integer
    Public l, g As Integer
    ''' <summary>
    ''' Month numbers split as strings from the comma-separated OccassionMonth column; arryIdx holds
    ''' how many there are.
    ''' </summary>
    Public occMonth As Array
    ''' <summary>
    ''' occYear, occDay, occDayNo and occWeekDay hold the current row's OccassionYear, OccassionDay,
    ''' WeekDayInMonth and WeekDayIndex. A value of -1 means the column was null.
    ''' </summary>
    Public occYear As Long
    Public occDay As Integer
    Public occDayNo As Integer
    Public occWeekDay As Integer
    ''' <summary>
    ''' Number of entries in occMonth. 0 means the row had no month list, and treeOcc reads it that
    ''' way.
    ''' </summary>
    Public arryIdx As Integer
    ''' <summary>
    ''' The current occasion's FromDate and ToDate; Date.MinValue means the column was null.
    ''' </summary>
    Public occFrmDate As Date
    Public occToDate As Date
    ''' <summary>
    ''' Schedule window passed to gridOccLoad. Every date that dayFind accepts lies on or between
    ''' these two days.
    ''' </summary>
    Public schFromDate As Date
    Public schToDate As Date
    ''' <summary>
    ''' Copy of gridOccLoad's sendSms flag. It tells dayFind whether to collect every matching date
    ''' or stop at the first.
    ''' </summary>
    Private gsendSms As Boolean

#End Region

#Region "Properties"

    ''' <summary>
    ''' Filled by contentChange and retriveDatas: startStr holds the pieces before the ContentsId 2
    ''' row, strReplace that row's Contents, and endStr the pieces after it.
    ''' </summary>
    Public startStr As String
    Public endStr As String
    Public strReplace As String
    ''' <summary>
    ''' Loaded from Params by selectSalute. contentChange acts only when IncludeSender is "1" and
    ''' the position is "Top" or "Bottom".
    ''' </summary>
    Public senderPosition As String
    Public senderCode As String
    Public IncludeSender As String

#End Region

#Region "Others Functions"

    ''' <summary>
    ''' Reads every Params row and copies the three sender keys it recognises; other keys are
    ''' ignored. A missing key leaves the field's earlier value, and a repeated key leaves the value
    ''' from the last row.
    ''' </summary>
    Public Sub selectSalute()
        Dim sql As String
        Dim com As New OleDbCommand
        Dim dad As New OleDbDataAdapter
        Dim ds As New DataSet

        sql = "SELECT SKey,SValue FROM Params"
        com = New OleDbCommand(sql, conReg)
        dad = New OleDbDataAdapter(com)
        dad.Fill(ds)
        For idx As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If ds.Tables(0).Rows(idx)(0) = "INCLUDE_SENDER_CODE" Then
                IncludeSender = (ds.Tables(0).Rows(idx)(1))
            End If
            If ds.Tables(0).Rows(idx)(0) = "SENDER_CODE" Then
                senderCode = (ds.Tables(0).Rows(idx)(1))
            End If
            If ds.Tables(0).Rows(idx)(0) = "SENDER_POSITION" Then
                senderPosition = (ds.Tables(0).Rows(idx)(1))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when the format has a ContentsId 2 row, and only then fills the strings
    ''' and adds a Bottom sender code. On False, startStr can still hold the Top sender code,
    ''' because it is set before the check. Example: INCLUDE_SENDER_CODE "1", SENDER_POSITION "Top"
    ''' and SENDER_CODE "ABC" give startStr "ABC" plus two carriage returns, and retriveDatas
    ''' appends after that.
    ''' </summary>
    Public Function contentChange(ByVal msgStrg As String, ByVal formatId As Long)
        ' Cleared first because retriveDatas only appends to these strings.
        startStr = ""
        endStr = ""
        strReplace = ""

        selectSalute()
        If IncludeSender = "1" And senderPosition = "Top" Then
            startStr = senderCode + vbCr + vbCr
        End If
        If isCustFmtDet(formatId) Then
            retriveDatas(formatId)
            If IncludeSender = "1" And senderPosition = "Bottom" Then
                endStr = endStr + vbCr + vbCr + senderCode
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Walks the format's rows in SlOrder. Each piece gets a leading space; ids below 9 add their
    ''' Contents text and ids above 8 add a placeholder from SmsFormat. Example: rows (1,"Hi"), (9),
    ''' (2,"Body"), (3,"Thanks") give startStr " Hi {Salutation} {Name}", strReplace "Body" and
    ''' endStr " Thanks". The function returns no value.
    ''' </summary>
    Public Function retriveDatas(ByVal formatId As Long)
        Dim sql As String
        Dim dt As DataTable
        Dim com As New OleDbCommand
        Dim dad As New OleDbDataAdapter
        Dim ds As New DataSet
        sql = "SELECT * FROM dbo.CustomFormatDet WHERE FormatId=" & formatId & " ORDER BY SlOrder"
        com = New OleDbCommand(sql, conReg)
        dad = New OleDbDataAdapter(com)
        dad.Fill(ds)

        ' Starts at 0 and flips to 1 at the first ContentsId 2 row, never going back. A later
        ' ContentsId 2 row therefore overwrites strReplace while the other rows keep going to
        ' endStr.
        Dim isStartStr As Integer

        For idx As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If ds.Tables(0).Rows(idx)("ContentsId") = 2 Then
                strReplace = ds.Tables(0).Rows(idx)("Contents")
                isStartStr = 1
                Continue For
            End If

            If isStartStr = 0 Then
                If ds.Tables(0).Rows(idx)("ContentsId") < 9 Then
                    startStr = startStr & " " & ds.Tables(0).Rows(idx)("Contents")
                End If
                If ds.Tables(0).Rows(idx)("ContentsId") > 8 Then
                    startStr = startStr & " " & SmsFormat(ds.Tables(0).Rows(idx)("ContentsId"))
                End If
            Else
                If ds.Tables(0).Rows(idx)("ContentsId") < 9 Then
                    endStr = endStr & " " & ds.Tables(0).Rows(idx)("Contents")
                End If
                If ds.Tables(0).Rows(idx)("ContentsId") > 8 Then
                    endStr = endStr & " " & SmsFormat(ds.Tables(0).Rows(idx)("ContentsId"))
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Maps ids 9 to 12 to the same tokens that content lists. Any other id returns Nothing, which
    ''' concatenates as an empty string, so retriveDatas adds only the separating space.
    ''' </summary>
    Private Function SmsFormat(ByVal contentsId As Integer) As String
        If contentsId = 9 Then
            Return "{Salutation} {Name}"
        ElseIf contentsId = 10 Then
            Return "{HouseName}"
        ElseIf contentsId = 11 Then
            Return "{BaptismalName}"
        ElseIf contentsId = 12 Then
            Return "{PetName}"
        End If
    End Function

    ''' <summary>
    ''' ExecuteScalar gives Nothing when no row matches, and CType of Nothing to Byte is 0, so a
    ''' missing row yields False. Unlike Fill, ExecuteScalar needs conReg to be open already.
    ''' </summary>
    Private Function isCustFmtDet(ByVal formatId As Integer)
        Dim sql As String
        sql = "SELECT 1 FROM CustomFormatDet WHERE FormatId=" & formatId & " AND ContentsId=2"
        If CType(New OleDbCommand(sql, conReg).ExecuteScalar, Byte) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Dataset Add"

    ''' <summary>
    ''' Rebuilding both tables drops every row from the previous call, including earlier occDataSet
    ''' results. Tables(0) of each DataSet exists again before any occasion is processed.
    ''' </summary>
    Public Sub datasetColAdd()
        'clears the tables and columns marked earlier
        dataSet.Tables.Clear()
        occDataSet.Tables.Clear()
        'add tables and columns
        dataSet.Tables.Add()
        occDataSet.Tables.Add()
        dataSet.Tables(0).Columns.Add("Code")
        dataSet.Tables(0).Columns.Add("Code1")

        occDataSet.Tables(0).Columns.Add("OccassionCategory")
        occDataSet.Tables(0).Columns.Add("Occassion")
        occDataSet.Tables(0).Columns.Add("Date")

        'load grid values
        content()
    End Sub

#End Region

#Region "Occasion Data Set Fill"

    ''' <summary>
    ''' The new row is written through index cnt, the row count taken before the add, which is that
    ''' row's position.
    ''' </summary>
    Private Sub occDataSetFill(ByVal occDate As Date, ByVal ds As DataSet, ByVal rwIdx As Integer)
        Dim cnt As Integer = occDataSet.Tables(0).Rows.Count
        occDataSet.Tables(0).Rows.Add()
        occDataSet.Tables(0).Rows(cnt).Item("OccassionCategory") = ds.Tables(0).Rows(rwIdx).Item("OccassionCategoryName")
        occDataSet.Tables(0).Rows(cnt).Item("Occassion") = ds.Tables(0).Rows(rwIdx).Item("Occassion")
        occDataSet.Tables(0).Rows(cnt).Item("Date") = occDate
    End Sub

#End Region

    'add rows to the datagrid
    Public Sub content()
        ' Builds the five token rows. "{Salutation} " keeps a trailing space, unlike the token
        ' SmsFormat produces.
        For k As Integer = 0 To 4
            dataSet.Tables(0).Rows.Add()
        Next
        dataSet.Tables(0).Rows(0).Item("Code") = "{Salutation} "
        dataSet.Tables(0).Rows(1).Item("Code") = "{Name}"
        dataSet.Tables(0).Rows(2).Item("Code") = "{HouseName}"
        dataSet.Tables(0).Rows(3).Item("Code") = "{BaptismalName}"
        dataSet.Tables(0).Rows(4).Item("Code") = "{PetName}"

        ' Code1 gets an empty string, so these cells hold text rather than DBNull.
        For k As Integer = 0 To 4
            dataSet.Tables(0).Rows(k).Item("Code1") = ""
        Next
    End Sub

#Region "Grid Load"

    ''' <summary>
    ''' In filter mode (sendSms False), Tables(0) of ds must have a ContactId column; contacts with
    ''' no occasion date in the window are deleted and the same ds is returned. In send mode only
    ''' conId is examined, and occDataSet comes back with every matching date. occTypeId -9999 means
    ''' no category filter. In send mode a non-empty Condition is appended after "c." in place of
    ''' the category filter.
    ''' </summary>
    Public Function gridOccLoad(ByVal ds As DataSet, ByVal occTypeId As Long, ByVal fromdate As Date, ByVal todate As Date, ByVal sendSms As Boolean, Optional ByVal conId As Long = -1, Optional ByVal Condition As String = "")
        'OccassionOccurence
        Dim SQLByrd As String
        Dim occDs1 As New DataSet
        Dim occDa As New OleDbDataAdapter
        Dim occCmd As OleDbCommand
        Dim recNum As Integer
        ' These fields must be set before treeOcc runs, because dayFind reads them.
        schFromDate = fromdate
        schToDate = todate
        gsendSms = sendSms
        datasetColAdd()

        If Not sendSms Then
            ' Walks backwards so that deleting row k, which AcceptChanges then removes from Rows,
            ' does not shift the rows still to be visited.
            For k As Integer = ds.Tables(0).Rows.Count - 1 To 0 Step -1
                SQLByrd = "SELECT ContactId,ContactOccassionId,Occassion,OccassionCategoryName,OccassionDay,OccassionMonth,OccassionYear, " _
                            & " OccassionOccurence,FromDate,ToDate,WeekDayInMonth,WeekDayIndex FROM dbo.ContactOccassions AS c inner join   OccassionCategoryMaster AS o ON  c.OccassionCategoryID =o.OccassionCategoryId WHERE ContactId=" & ds.Tables(0).Rows(k).Item("ContactId")

                If occTypeId <> -9999 Then
                    SQLByrd = SQLByrd & " AND c.OccassionCategoryID=" & occTypeId
                End If
                occCmd = New OleDbCommand(SQLByrd, conReg)
                occDa = New OleDbDataAdapter(occCmd)
                ' Fill into the same DataSet appends to its table, which is why occDs1 is cleared
                ' at the end of each contact.
                occDa.Fill(occDs1)
                ' Each occasion first loads its columns into the shared fields; treeOcc returns 1
                ' at the first date in range, and one hit is enough to keep the contact.
                For i As Integer = 0 To occDs1.Tables(0).Rows.Count - 1
                    assgValue(i, occDs1)
                    recNum = treeOcc(occDs1, i)
                    If recNum = 1 Then
                        Exit For
                    End If
                Next
                ' recNum 0 means no occasion produced a date. A treeOcc call that returns nothing,
                ' because no usable fields were set, also converts to 0.
                If recNum = 0 Then
                    ds.Tables(0).Rows(k).Delete()
                    ds.Tables(0).AcceptChanges()
                End If
                ' Reset for each contact so that one contact's hit cannot keep the next.
                recNum = 0
                f = 0
                occDs1.Clear()
            Next
            Return ds
        Else
            SQLByrd = "SELECT ContactId,ContactOccassionId,Occassion,OccassionCategoryName,OccassionDay,OccassionMonth,OccassionYear, " _
                        & " OccassionOccurence,FromDate,ToDate,WeekDayInMonth,WeekDayIndex FROM dbo.ContactOccassions AS c inner join   OccassionCategoryMaster AS o ON  c.OccassionCategoryID =o.OccassionCategoryId WHERE ContactId=" & conId

            ' Not applies after the = comparison, so this reads (occTypeId is not -9999) And
            ' (Condition is empty).
            If Not occTypeId = -9999 And Condition = "" Then
                SQLByrd = SQLByrd & " AND c.OccassionCategoryID=" & occTypeId
            End If
            If Condition <> "" Then
                SQLByrd = SQLByrd & " AND c." & Condition
            End If
            occCmd = New OleDbCommand(SQLByrd, conReg)
            occDa = New OleDbDataAdapter(occCmd)
            occDa.Fill(occDs1)
            ' No early exit here, because in send mode dayFind adds every matching date to
            ' occDataSet instead of returning. f is reset so each occasion starts at 0.
            For i As Integer = 0 To occDs1.Tables(0).Rows.Count - 1
                assgValue(i, occDs1)
                recNum = treeOcc(occDs1, i)
                f = 0
            Next
            Return occDataSet
        End If

    End Function

#End Region

    ''' <summary>
    ''' Builds a candidate date for the given month and year, or for a day offset, and records it if
    ''' it passes the occCase range test and is not listed as inactive. In filter mode it returns 2
    ''' at a hit. In send mode a hit adds a row, sets f to 1 and returns nothing, exactly as a miss
    ''' does. Optional dates left out are Date.MinValue, and each case test reads only dates that
    ''' its caller passes.
    ''' </summary>
    Private Function dayFind(ByVal ds1 As DataSet, ByVal idx As Integer, Optional ByVal day As Integer = -1, Optional ByVal month As Integer = -1, Optional ByVal year As Long = -1, Optional ByVal fromDate As Date = Nothing, Optional ByVal toDate As Date = Nothing)
        Dim n As Integer
        Dim occYrMth As Date

        ' Fixed day of month. The string is in day/month/year order, so the implicit conversion to
        ' Date depends on a culture that reads the day first. n is still 0 here, so DateAdd adds
        ' no months.
        If occDay <> -1 Then
            occYrMth = ds1.Tables(0).Rows(idx).Item("OccassionDay") & "/" & month & "/" & year
            occYrMth = DateAdd(DateInterval.Month, n, occYrMth)
        Else
            Dim nofdays, dayno, weekday As Integer

            ' Nth weekday of the month. WeekDayInMonth is 1-based, giving dayno 0 to 4, and
            ' WeekDayIndex is compared with DayOfWeek, where Sunday is 0.
            If occDayNo <> 0 And occWeekDay <> -1 Then
                dayno = ds1.Tables(0).Rows(idx).Item("WeekDayInMonth") - 1
                weekday = ds1.Tables(0).Rows(idx).Item("WeekDayIndex")
                occYrMth = 1 & "/" & month & "/" & year
                occYrMth = DateAdd(DateInterval.Month, n, occYrMth)

                ' nofdays is the zero-based offset from the 1st: the gap to the first matching
                ' weekday plus dayno weeks. Example: a month starting on Wednesday (3), looking
                ' for the second Monday (1), gives 7-3+1+7 = 12, so the 13th.
                If occYrMth.DayOfWeek <= weekday Then
                    nofdays = weekday - occYrMth.DayOfWeek + (dayno * 7)
                Else
                    nofdays = 7 - occYrMth.DayOfWeek
                    nofdays = nofdays + weekday + (dayno * 7)
                End If

                ' Only a fifth occurrence can run past the month, since otherwise the largest
                ' offset is 6+21 = 27. An offset at or beyond DaysInMonth steps back a week, so
                ' the fifth becomes the last. Example: in a 30-day month starting Wednesday, the
                ' fifth Monday gives 5+28 = 33, then 26, so the 27th.
                If dayno = 4 Then
                    If nofdays > Date.DaysInMonth(occYrMth.Year, occYrMth.Month) Then
                        nofdays = nofdays - 7
                    ElseIf nofdays = Date.DaysInMonth(occYrMth.Year, occYrMth.Month) Then
                        nofdays = nofdays - 7
                    End If
                End If
                occYrMth = CDate(nofdays + 1 & "/" & occYrMth.Month & "/" & occYrMth.Year)
                n = 1
            ElseIf occDayNo = 0 Then
                For m As Integer = 0 To 5
                    occYrMth = 1 & "/" & month & "/" & year
                    weekday = ds1.Tables(0).Rows(idx).Item("WeekDayIndex")
                    If occYrMth.DayOfWeek <= weekday Then
                        nofdays = weekday - occYrMth.DayOfWeek + (m * 7)
                    Else
                        nofdays = 7 - occYrMth.DayOfWeek
                        nofdays = nofdays + weekday + (m * 7)
                    End If

                    ' An offset past the last day ends the whole function through L1. Because m =
                    ' 5 gives at least 35, the loop always leaves this way, so the case tests
                    ' below never run for this branch.
                    If nofdays > Date.DaysInMonth(occYrMth.Year, occYrMth.Month) - 1 Then
                        nofdays = nofdays - 7
                        GoTo L1
                    End If

                    occYrMth = CDate(nofdays + 1 & "/" & occYrMth.Month & "/" & occYrMth.Year)
                    ' An inactive date skips to the next week. In send mode every accepted week is
                    ' added; in filter mode the first one returns 2.
                    If occCase = 6 Or occCase = 5 Then
                        If DateDiff(DateInterval.Day, occFrmDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schFromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schToDate.Date, occYrMth.Date) <= 0 Then
                            If occIsInactive(ds1.Tables(0).Rows(idx).Item("ContactOccassionId"), occYrMth.Date) Then Continue For
                            f = 1
                            If gsendSms Then
                                occDataSetFill(occYrMth, ds1, idx)
                                Continue For
                            Else
                                Return (f + 1)
                            End If
                        End If
                    ElseIf occCase = 7 Or occCase = 8 Then
                        If DateDiff(DateInterval.Day, schFromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schToDate.Date, occYrMth.Date) <= 0 Then
                            If occIsInactive(ds1.Tables(0).Rows(idx).Item("ContactOccassionId"), occYrMth.Date) Then Continue For
                            f = 1
                            If gsendSms Then
                                occDataSetFill(occYrMth, ds1, idx)
                                Continue For
                            Else
                                Return (f + 1)
                            End If
                        End If
                    Else
                        If DateDiff(DateInterval.Day, toDate.Date, occYrMth.Date) <= 0 And DateDiff(DateInterval.Day, occFrmDate, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schFromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schToDate.Date, occYrMth.Date) <= 0 Then
                            If occIsInactive(ds1.Tables(0).Rows(idx).Item("ContactOccassionId"), occYrMth.Date) Then Continue For
                            f = 1
                            If gsendSms Then
                                occDataSetFill(occYrMth, ds1, idx)
                                Continue For
                            Else
                                Return (f + 1)
                            End If
                        End If
                    End If
                Next
            Else
                ' With no day or weekday pattern, the date is fromDate plus day days; occAdd cases
                ' 3 and 6 use this in their daily loops.
                occYrMth = DateAdd(DateInterval.Day, day, fromDate)

            End If
        End If

        ' The tests below differ only in their bounds, and all of them require schFromDate <= date
        ' <= schToDate. Cases 1, 4 and 5 add occFrmDate and toDate, 2 and 3 add fromDate and
        ' toDate, 6 adds occFrmDate only, and 7 and 8 add nothing. DateDiff(Day, a, b) >= 0 means
        ' b is on or after a.
        If occCase = 1 Or occCase = 4 Then
            If DateDiff(DateInterval.Day, toDate.Date, occYrMth.Date) <= 0 And DateDiff(DateInterval.Day, occFrmDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schFromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schToDate.Date, occYrMth.Date) <= 0 Then
                ' An inactive date leaves with nothing returned, which callers treat as a miss.
                If occIsInactive(ds1.Tables(0).Rows(idx).Item("ContactOccassionId"), occYrMth.Date) Then Exit Function
                f = 1
                If gsendSms Then
                    occDataSetFill(occYrMth, ds1, idx)
                Else
                    Return (f + 1)
                End If
            End If
        End If
        If occCase = 2 Then
            If DateDiff(DateInterval.Day, toDate.Date, occYrMth.Date) <= 0 And DateDiff(DateInterval.Day, fromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schFromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schToDate.Date, occYrMth.Date) <= 0 Then
                If occIsInactive(ds1.Tables(0).Rows(idx).Item("ContactOccassionId"), occYrMth.Date) Then Exit Function
                f = 1
                If gsendSms Then
                    occDataSetFill(occYrMth, ds1, idx)
                Else
                    Return (f + 1)
                End If
            End If
        End If
        If occCase = 3 Then
            If DateDiff(DateInterval.Day, toDate.Date, occYrMth.Date) <= 0 And DateDiff(DateInterval.Day, fromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schFromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schToDate.Date, occYrMth.Date) <= 0 Then
                If occIsInactive(ds1.Tables(0).Rows(idx).Item("ContactOccassionId"), occYrMth.Date) Then Exit Function
                f = 1
                If gsendSms Then
                    occDataSetFill(occYrMth, ds1, idx)
                Else
                    Return (f + 1)
                End If
            End If
        End If
        If occCase = 5 Then
            If DateDiff(DateInterval.Day, toDate.Date, occYrMth.Date) <= 0 And DateDiff(DateInterval.Day, occFrmDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schFromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schToDate.Date, occYrMth.Date) <= 0 Then
                If occIsInactive(ds1.Tables(0).Rows(idx).Item("ContactOccassionId"), occYrMth.Date) Then Exit Function
                f = 1
                If gsendSms Then
                    occDataSetFill(occYrMth, ds1, idx)
                Else
                    Return (f + 1)
                End If
            End If
        End If

        If occCase = 6 Then
            If DateDiff(DateInterval.Day, occFrmDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schFromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schToDate.Date, occYrMth.Date) <= 0 Then
                If occIsInactive(ds1.Tables(0).Rows(idx).Item("ContactOccassionId"), occYrMth.Date) Then Exit Function
                f = 1
                If gsendSms Then
                    occDataSetFill(occYrMth, ds1, idx)
                Else
                    Return (f + 1)
                End If
            End If
        End If

        If occCase = 7 Or occCase = 8 Then
            If DateDiff(DateInterval.Day, schFromDate.Date, occYrMth.Date) >= 0 And DateDiff(DateInterval.Day, schToDate.Date, occYrMth.Date) <= 0 Then
                If occIsInactive(ds1.Tables(0).Rows(idx).Item("ContactOccassionId"), occYrMth.Date) Then Exit Function
                f = 1
                If gsendSms Then
                    occDataSetFill(occYrMth, ds1, idx)
                Else
                    Return (f + 1)
                End If
            End If
        End If

L1:
    End Function

#Region "Occassion Add"

    ''' <summary>
    ''' Lists the candidate months, years or days for occCase and calls dayFind on each. It returns
    ''' 1 as soon as dayFind reports 2 in filter mode; otherwise it returns f, which is 1 only if
    ''' send mode collected a date. When the pattern guard fails it returns nothing, which callers
    ''' read as 0.
    ''' </summary>
    Private Function occAdd(ByVal ds1 As DataSet, ByVal rwIdx As Integer)
        Dim intMth As Integer
        Dim occYrMth As Date

        If occCase = 1 Then
            ' And binds before Or, so this reads: (week number and weekday both set) or a day of
            ' month set. The ElseIf takes a weekday with no week number and runs the same loop.
            If occDayNo <> -1 And occWeekDay <> -1 Or occDay <> -1 Then
                For t As Integer = 0 To occMonth.Length - 1
                    If dayFind(ds1, rwIdx, , occMonth(t), occYear, occFrmDate, occToDate) = 2 Then
                        Return (1)
                    End If
                Next
                Return (f)
            ElseIf occWeekDay > -1 Then
                For t As Integer = 0 To occMonth.Length - 1
                    If dayFind(ds1, rwIdx, , occMonth(t), occYear, occFrmDate, occToDate) = 2 Then
                        Return (1)
                    End If
                Next
                Return (f)
            End If

        ElseIf occCase = 2 Then
            ' Case 2 has no year, so each listed month is tried in every year the schedule window
            ' touches. Example: December 2023 to January 2024 means two years times the listed
            ' months.
            If occDayNo <> -1 And occWeekDay <> -1 Or occDay <> -1 Or occWeekDay > -1 Then
                For y As Integer = schFromDate.Year To schToDate.Year
                    For t As Integer = 0 To occMonth.Length - 1
                        If dayFind(ds1, rwIdx, , occMonth(t), y, occFrmDate, occToDate) = 2 Then
                            Return (1)
                        End If
                    Next
                Next
                Return (f)
            End If
        ElseIf occCase = 3 Then
            If occDayNo <> -1 And occWeekDay <> -1 Or occDay <> -1 Or occWeekDay > -1 Then
                ' DateDiff in months counts month boundaries, so Jan 15 to Mar 2 gives 2 and the
                ' loop visits January, February and March. intMth moves in step with t.
                For t As Long = 0 To DateDiff(DateInterval.Month, occFrmDate, occToDate)
                    occYrMth = DateAdd(DateInterval.Month, intMth, occFrmDate)
                    If dayFind(ds1, rwIdx, , occYrMth.Month, occYrMth.Year, occFrmDate, occToDate) = 2 Then
                        Return (1)
                    End If
                    intMth = intMth + 1
                Next
                Return (f)
            Else
                ' With no day or weekday pattern, every day from occFrmDate to occToDate inclusive
                ' is tried, passed as offset t to dayFind's last branch.
                For t As Long = 0 To DateDiff(DateInterval.Day, occFrmDate, occToDate)
                    If dayFind(ds1, rwIdx, t, , , occFrmDate, occToDate) = 2 Then
                        Return (1)
                    End If
                Next
                Return (f)
            End If
        ElseIf occCase = 4 Then
            If occDayNo <> -1 And occWeekDay <> -1 Or occDay <> -1 Or occWeekDay > -1 Then
                ' The upper bound for case 4 is the end of occYear. The string is in
                ' day/month/year order, so it relies on a day-first culture.
                occYrMth = 31 & "/" & 12 & "/" & occYear
                For t As Integer = 0 To arryIdx - 1
                    If dayFind(ds1, rwIdx, , occMonth(t), occYear, , occYrMth) = 2 Then
                        Return (1)
                    End If
                Next
                Return (f)
            End If
        ElseIf occCase = 5 Then
            If occDayNo <> -1 And occWeekDay <> -1 Or occDay <> -1 Or occWeekDay > -1 Then
                ' Case 5 has no ToDate, so the schedule end serves as the upper bound.
                occYrMth = schToDate
                For y As Integer = schFromDate.Year To schToDate.Year
                    For t As Integer = 0 To arryIdx - 1
                        If dayFind(ds1, rwIdx, , occMonth(t), y, , occYrMth) = 2 Then
                            Return (1)
                        End If
                    Next
                Next
                Return (f)
            End If
        ElseIf occCase = 6 Then
            If occDayNo <> -1 And occWeekDay <> -1 Or occDay <> -1 Or occWeekDay > -1 Then
                ' Walks from occFrmDate to the schedule end, by month when there is a pattern and
                ' by day when there is not.
                occYrMth = schToDate
                For t As Long = 0 To DateDiff(DateInterval.Month, occFrmDate, occYrMth)
                    occYrMth = DateAdd(DateInterval.Month, intMth, occFrmDate)
                    If dayFind(ds1, rwIdx, , occYrMth.Month, occYrMth.Year) = 2 Then
                        Return (1)
                    End If
                    intMth = intMth + 1
                Next
                Return (f)
            Else
                occYrMth = schToDate
                For t As Long = 0 To DateDiff(DateInterval.Day, occFrmDate, occYrMth)
                    occYrMth = DateAdd(DateInterval.Day, intMth, occFrmDate)
                    If dayFind(ds1, rwIdx, t, , occYrMth.Year, occFrmDate) = 2 Then
                        Return (1)
                    End If
                    intMth = intMth + 1
                Next
                Return (f)
            End If
        ElseIf occCase = 7 Then
            If occDayNo <> -1 And occWeekDay <> -1 Or occDay <> -1 Or occWeekDay > -1 Then
                For t As Integer = 0 To arryIdx - 1
                    If dayFind(ds1, rwIdx, , occMonth(t), occYear) = 2 Then
                        Return (1)
                    End If
                Next
                Return (f)
            End If
        ElseIf occCase = 8 Then
            If occDayNo <> -1 And occWeekDay <> -1 Or occDay <> -1 Or occWeekDay > -1 Then
                For y As Integer = schFromDate.Year To schToDate.Year
                    For t As Integer = 0 To arryIdx - 1
                        ' Now.Date is passed as fromDate, but the case 7 and 8 test in dayFind
                        ' reads only the schedule window.
                        If dayFind(ds1, rwIdx, , occMonth(t), y, Now.Date) = 2 Then
                            Return (1)
                        End If
                    Next
                Next
                Return (f)
            End If
        End If
    End Function

#End Region

#Region "Assigning and Re assigning the values in case Of all Combo fields disabled"

    ''' <summary>
    ''' Picks the most specific case from which fields are set, in this order: From+To+Year+Months
    ''' 1, From+To+Months 2, From+To 3, From+Year+Months 4, From+Months 5, From 6, Year+Months 7,
    ''' Months 8. A row with none of these, or with only ToDate or only a year, returns nothing,
    ''' which callers read as 0.
    ''' </summary>
    Private Function treeOcc(ByVal ds1 As DataSet, ByVal rwId As Integer)
        If occFrmDate <> Date.MinValue And occToDate <> Date.MinValue And occYear <> -1 And arryIdx <> 0 Then
            occCase = 1
            Return (occAdd(ds1, rwId))
        ElseIf occFrmDate <> Date.MinValue And occToDate <> Date.MinValue And arryIdx <> 0 Then
            occCase = 2
            Return (occAdd(ds1, rwId))
        ElseIf occFrmDate <> Date.MinValue And occToDate <> Date.MinValue Then
            occCase = 3
            Return (occAdd(ds1, rwId))
        ElseIf occFrmDate <> Date.MinValue And occYear <> -1 And arryIdx <> 0 Then
            occCase = 4
            Return (occAdd(ds1, rwId))
        ElseIf occFrmDate <> Date.MinValue And arryIdx <> 0 Then
            occCase = 5
            Return (occAdd(ds1, rwId))
        ElseIf occFrmDate <> Date.MinValue Then
            occCase = 6
            Return (occAdd(ds1, rwId))
        ElseIf occYear <> -1 And arryIdx <> 0 Then
            occCase = 7
            Return (occAdd(ds1, rwId))
        ElseIf arryIdx <> 0 Then
            occCase = 8
            Return (occAdd(ds1, rwId))
        End If
    End Function

    ''' <summary>
    ''' Sentinels for "not set": Date.MinValue for dates, -1 for numbers and 0 months. Runs before
    ''' each row so values from the previous occasion cannot carry over. occMonth itself is not
    ''' cleared, but every case that reads it requires arryIdx to be non-zero.
    ''' </summary>
    Private Sub reAssignValue()
        occFrmDate = Date.MinValue
        occToDate = Date.MinValue
        occYear = -1
        occDay = -1
        occDayNo = -1
        occWeekDay = -1
        arryIdx = 0
    End Sub

    ''' <summary>
    ''' Null columns keep their sentinel. OccassionMonth "1,5,12" splits into three strings, so
    ''' arryIdx becomes 3.
    ''' </summary>
    Private Sub assgValue(ByVal idx As Integer, ByVal ds1 As DataSet)
        reAssignValue()
        If Not IsDBNull(ds1.Tables(0).Rows(idx).Item("FromDate")) Then occFrmDate = ds1.Tables(0).Rows(idx).Item("FromDate")
        If Not IsDBNull(ds1.Tables(0).Rows(idx).Item("ToDate")) Then occToDate = ds1.Tables(0).Rows(idx).Item("ToDate")
        If Not IsDBNull(ds1.Tables(0).Rows(idx).Item("OccassionYear")) Then occYear = ds1.Tables(0).Rows(idx).Item("OccassionYear")
        If Not IsDBNull(ds1.Tables(0).Rows(idx).Item("OccassionMonth")) Then occMonth = Split(ds1.Tables(0).Rows(idx).Item("OccassionMonth"), ",") : arryIdx = occMonth.Length
        If Not IsDBNull(ds1.Tables(0).Rows(idx).Item("OccassionDay")) Then occDay = ds1.Tables(0).Rows(idx).Item("OccassionDay")
        If Not IsDBNull(ds1.Tables(0).Rows(idx).Item("WeekDayInMonth")) Then occDayNo = ds1.Tables(0).Rows(idx).Item("WeekDayInMonth")
        If Not IsDBNull(ds1.Tables(0).Rows(idx).Item("WeekDayIndex")) Then occWeekDay = ds1.Tables(0).Rows(idx).Item("WeekDayIndex")
    End Sub

#End Region


    ''' <summary>
    ''' True when ContactInactiveOccassions has a row for this occasion on this date. The Date
    ''' argument arrives converted to String and goes through strSQL before concatenation. With no
    ''' row, ExecuteScalar returns Nothing, which CInt turns into 0, giving False.
    ''' </summary>
    Private Function occIsInactive(ByVal occId As Long, ByVal occDate As String)
        Dim Sql As String
        Dim dds As New DataSet
        Dim da As New OleDbDataAdapter
        Sql = "SELECT 1 FROM ContactInactiveOccassions WHERE ContactOccassionId=" & occId & " AND InActiveDate=" & strSQL(occDate)
        If CInt(New OleDbCommand(Sql, conReg).ExecuteScalar) = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
