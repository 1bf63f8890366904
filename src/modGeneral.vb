Imports RALLEREL.mdlDataGridView
Imports RALLEREL.mdlSendMail
Imports System.Data.OleDb
Imports System.Net.Mail
Imports Microsoft.Reporting.WinForms
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Newtonsoft.Json
Imports System.Text

''' <summary>
''' Shared data-access helpers built on OleDb. Any helper given no connection runs its command on
''' conSchool. The Registry and SystemSettings helpers use conReg, and the Params helpers use
''' whatever connection the caller passes. Where a transaction is accepted, it is attached to the
''' command only when one is supplied.
''' </summary>
Module mdlDatabase
    ''' <summary>
    ''' Only DBNull.Value is mapped, to an empty string. Callers must not pass Nothing, because
    ''' every other value goes straight to fld.ToString.
    ''' </summary>
    Public Function uNullStr(ByVal fld As Object) As String
        If (fld Is DBNull.Value) Then
            Return ""
        Else
            Return fld.ToString
        End If

    End Function
    ''' <summary>
    ''' The text from ToString is converted to Double on return. A field holding "12.5" yields 12.5,
    ''' and DBNull yields 0.
    ''' </summary>
    Public Function uNullNum(ByVal fld As Object) As Double
        If (fld Is DBNull.Value) Then
            Return 0
        Else
            Return fld.ToString
        End If
    End Function

    ''' <summary>
    ''' The result's type depends on the input. A non-null field comes back as a String from
    ''' ToString, while a null field gives a Date (the current time) or an empty String, depending
    ''' on ReturnCurrentDateAsDefault.
    ''' </summary>
    Public Function uNullDate(ByVal fld As Object, Optional ReturnCurrentDateAsDefault As Boolean = True) As Object
        If (fld Is DBNull.Value) Then
            If (ReturnCurrentDateAsDefault = True) Then
                Return Date.Now
            Else
                Return ""
            End If
        Else
            Return fld.ToString
        End If
    End Function

    ''' <summary>
    ''' Computes the next id as MAX(field)+1, with the field and table names spliced into the SQL
    ''' text. An aggregate query always returns one row, so Read succeeds. An empty table gives a
    ''' null MAX and therefore 1. For example, a highest id of 57 gives 58. The reader is closed
    ''' before returning, so the connection is free for the caller's next command.
    ''' </summary>
    Public Function getNewId(ByVal fldnm As String, ByVal tableName As String, Optional ByVal conVal As Object = Nothing, Optional ByVal tranOb As Object = Nothing) As Long
        Dim qry = "SELECT MAX(" & fldnm & ") + 1 FROM " & tableName
        Dim cmd As OleDbCommand
        If conVal Is Nothing Then
            cmd = New OleDbCommand(qry, conSchool)
        Else
            cmd = New OleDbCommand(qry, conVal)
        End If
        If tranOb IsNot Nothing Then
            cmd.Transaction = tranOb
        End If
        Dim data As OleDbDataReader = cmd.ExecuteReader

        If data.Read Then
            If IsDBNull(data.GetValue(0)) Then
                getNewId = 1
            Else
                ' Val parses the numeric text of the aggregate before it is narrowed to Long.
                getNewId = CType(Val(data.GetValue(0)), Long)
            End If
        End If
        data.Close()
    End Function

    ''' <summary>
    ''' Casting the column to INT makes the maximum numeric rather than textual. For stored text "9"
    ''' and "10", a text MAX would be "9", but here the result is 10+1 = 11. No transaction can be
    ''' attached to this command.
    ''' </summary>
    Function getTextNewId(ByVal fldnm As String, ByVal tableName As String, Optional ByVal conVal As Object = Nothing) As Long

        Dim qry = "SELECT MAX(CAST(" & fldnm & " AS INT)) + 1 from " & tableName
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader

        If conVal Is Nothing Then
            cmd = New OleDbCommand(qry, conSchool)
        Else
            cmd = New OleDbCommand(qry, conVal)
        End If

        data = cmd.ExecuteReader

        If data.Read Then
            If IsDBNull(data.GetValue(0)) Then
                getTextNewId = 1
            Else
                getTextNewId = CType(Val(data.GetValue(0)), Long)
            End If
        End If

        data.Close()

    End Function


    ''' <summary>
    ''' Ids up to 100 are kept back, so the result is never below 101. An empty table gives getNewId
    ''' 1, which becomes 101. A maximum of 40 also gives 101, while a maximum of 150 gives 151. The
    ''' four branches pass the same values on, since getNewId treats Nothing as "not supplied".
    ''' </summary>
    Public Function getNewUnreservedId(ByVal fldnm As String, ByVal tableName As String, Optional ByVal conVal As Object = Nothing, Optional ByVal tranOb As Object = Nothing) As Long
        Dim res As Long
        If conVal Is Nothing Then
            If tranOb Is Nothing Then
                res = getNewId(fldnm, tableName)
            Else
                res = getNewId(fldnm, tableName, Nothing, tranOb)
            End If
        Else
            If tranOb Is Nothing Then
                res = getNewId(fldnm, tableName, conVal)
            Else
                res = getNewId(fldnm, tableName, conVal, tranOb)
            End If
        End If
        If (res <= 100) Then
            Return (101)
        Else
            Return (res)
        End If

    End Function


    ''' <summary>
    ''' Only updates an existing Registry row on conReg and never inserts one. A name with no row
    ''' leaves the table unchanged, and no error is raised. Rows are created by registryNewEntry.
    ''' </summary>
    Public Sub setRegistry(ByVal VariableName As String, ByVal value As String)
        Dim qry As String

        qry = "UPDATE Registry SET value=? WHERE VariableName=?"

        Dim cmd As OleDbCommand = New OleDbCommand(qry, conReg)
        ' OleDb binds parameters by position, so these AddWithValue calls must stay in the same
        ' order as the ? placeholders. The parameter names are ignored.
        cmd.Parameters.AddWithValue("@value", If(value, ""))
        cmd.Parameters.AddWithValue("@VariableName", Trim(VariableName))
        cmd.ExecuteNonQuery()
        cmd.Dispose()

    End Sub

    ''' <summary>
    ''' Reads one Registry value from conReg by its trimmed name. The Err.Raise for a missing name
    ''' is caught by this method's own Catch. So a missing variable, or any other failure, ends with
    ''' the function returning Nothing instead of propagating an error.
    ''' </summary>
    Public Function getRegistry(ByVal VariableName As String) As String
        Dim qry As String
        Dim data As OleDbDataReader
        Dim cmd As OleDbCommand
        Try
            qry = "SELECT Value From Registry WHERE VariableName=?"
            cmd = New OleDbCommand(qry, conReg)
            cmd.Parameters.AddWithValue("@VariableName", Trim(VariableName))
            data = cmd.ExecuteReader

            If (data.HasRows) Then
                data.Read()
                ' The column value is converted implicitly to String. When several rows share the
                ' name, only the first one read is used.
                getRegistry = data("Value")
            Else
                Err.Raise(-9999, , VariableName & " Not found in Registry,Contact Software Vendor ")
            End If
            data.Close()
        Catch ex As Exception
            data.Close()
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Overwrites the SValue of an existing Params key on the caller's connection. The optional
    ''' transaction lets it join a larger unit of work. A key that is not present changes nothing.
    ''' </summary>
    Public Sub setParams(varnm As String, value As String, ByVal conVal As OleDbConnection, Optional ByVal tranOb As Object = Nothing)

        Dim qry As String
        qry = "UPDATE Params SET SValue=? WHERE SKey=?"
        Dim cmd As OleDbCommand = New OleDbCommand(qry, conVal)
        cmd.Parameters.AddWithValue("@SValue", If(value, ""))
        cmd.Parameters.AddWithValue("@SKey", If(varnm, ""))

        If tranOb IsNot Nothing Then
            cmd.Transaction = tranOb
        End If

        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Uses a DataAdapter, which opens the connection itself if it is closed and closes it again
    ''' afterwards. As in getRegistry, the Err.Raise for a missing key is caught locally, so the
    ''' result is Nothing rather than an exception.
    ''' </summary>
    Public Function getParams(varnm As String, ByVal conVal As OleDbConnection, Optional ByVal tranOb As Object = Nothing) As String

        Dim qry As String
        Dim da As OleDbDataAdapter
        Dim data As New DataSet
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand
        Try
            qry = "SELECT SValue FROM Params WHERE SKey=?"
            cmd.CommandText = qry
            cmd.Connection = conVal
            ' The key is sent with one trailing space appended. setParams and parameterNewEntry
            ' send their key exactly as given.
            cmd.Parameters.AddWithValue("@SKey", varnm & " ")
            If tranOb IsNot Nothing Then
                cmd.Transaction = tranOb
            End If
            da = New OleDbDataAdapter(cmd)
            da.Fill(data)
            da.Dispose()
            If data.Tables(0).Rows.Count > 0 Then
                getParams = data.Tables(0).Rows(0)("SValue").ToString
            Else
                Err.Raise(-9999, , varnm & " Not found in Params,Contact Software Vendor ")
            End If
        Catch ex As Exception
            da.Dispose()
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Deletes by the key with one trailing space appended, matching the lookup in getParams. The
    ''' function never assigns its String result, so it returns Nothing. Failures are rethrown after
    ''' the command is disposed.
    ''' </summary>
    Public Function deleteParams(varnm As String, ByVal conVal As OleDbConnection, Optional ByVal tranOb As Object = Nothing) As String

        Dim qry As String
        Dim data As New DataSet
        Dim da As OleDbDataAdapter
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand
        Try

            qry = "DELETE FROM Params WHERE SKey=?"
            cmd.CommandText = qry
            cmd.Parameters.AddWithValue("@SKey", varnm & " ")
            If tranOb IsNot Nothing Then
                cmd.Transaction = tranOb
            End If
            cmd.Connection = conVal
            cmd.ExecuteNonQuery()
        Catch ex As Exception

            If da IsNot Nothing Then da.Dispose()
            cmd.Dispose()
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Seeds a Params row only when the key is absent, so repeated calls with the same key leave
    ''' the first stored value in place. Errors are shown in a message box and not rethrown.
    ''' Err.Description inside the Catch reflects the caught exception.
    ''' </summary>
    Public Sub parameterNewEntry(ByVal SKey As String, ByVal sValue As String, ByVal Description As String, ByVal SAccess As String, ByVal forWhat As String, ByVal conVal As OleDbConnection)
        Dim qry As String
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader

        Try
            qry = "SELECT SKey FROM params WHERE SKey=?"
            cmd = New OleDbCommand(qry, conVal)
            cmd.Parameters.AddWithValue("@SKey", If(SKey, ""))
            data = cmd.ExecuteReader

            If Not data.HasRows Then
                ' An OleDb connection serving an open reader can do nothing but close it. So the
                ' reader must be closed before the insert runs on the same connection.
                data.Close()
                qry = "INSERT INTO Params(SKey, SValue, Description, SAccess,ForWhat) VALUES(?,?,? ,?,?)"
                cmd = New OleDbCommand(qry, conVal)
                cmd.Parameters.AddWithValue("@SKey", If(SKey, ""))
                cmd.Parameters.AddWithValue("@SValue", If(sValue, ""))
                cmd.Parameters.AddWithValue("@Description", If(Description, ""))
                cmd.Parameters.AddWithValue("@SAccess", If(SAccess, ""))
                cmd.Parameters.AddWithValue("@ForWhat", If(forWhat, ""))
                cmd.ExecuteNonQuery()

            End If

        Catch ex As Exception
            MessageBox.Show(Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            ' Finally closes the reader only if it is still open, covering both the "already
            ' exists" path and a failure midway.
            If data IsNot Nothing AndAlso data.IsClosed = False Then
                data.Close()
            End If
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same check-then-insert pattern as parameterNewEntry. Unlike setRegistry and
    ''' getRegistry, which use conReg, this check and insert run on conSchool.
    ''' </summary>
    Public Sub registryNewEntry(ByVal VariableName As String, ByVal value As String, ByVal Description As String, ByVal UserType As String)
        Dim qry As String
        Dim cmd As OleDbCommand
        Dim data As OleDbDataReader
        Try
            qry = "SELECT  VariableName FROM Registry WHERE VariableName =?"
            cmd = New OleDbCommand(qry, conSchool)
            cmd.Parameters.AddWithValue("@VariableName", If(VariableName, ""))
            data = cmd.ExecuteReader


            If data.HasRows = False Then
                data.Close()
                qry = "INSERT INTO Registry(VariableName,Value,Description,UserType) Values( ?,?,?,?)"
                cmd = New OleDbCommand(qry, conSchool)
                cmd.Parameters.AddWithValue("@VariableName", If(VariableName, ""))
                cmd.Parameters.AddWithValue("@Value", If(value, ""))
                cmd.Parameters.AddWithValue("@Description", If(Description, ""))
                cmd.Parameters.AddWithValue("@UserType", If(UserType, ""))
                cmd.ExecuteNonQuery()

            End If
        Catch ex As Exception
            MessageBox.Show(Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            If data IsNot Nothing AndAlso data.IsClosed = False Then
                data.Close()
            End If
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Returns the affected row count from ExecuteNonQuery. An empty whereQry produces an INSERT,
    ''' and anything else an UPDATE limited by that clause. Hashtable values are written into the
    ''' SQL text verbatim, so string values must already carry their quotes.
    ''' </summary>
    Public Function saveRecords(ByVal tableName As String, ByVal fields As Hashtable, Optional ByVal whereQry As String = "", Optional ByRef conVal As OleDbConnection = Nothing, Optional ByRef sqlTran As OleDbTransaction = Nothing) As Integer
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand()

        ''Assign transaction if sqlTran is not nothing
        If Not IsNothing(sqlTran) Then
            cmd.Transaction = sqlTran
        End If

        ''connection 
        If IsNothing(conVal) Then
            cmd.Connection = conSchool
        Else
            cmd.Connection = conVal
        End If
        cmd.CommandType = CommandType.Text
        cmd.CommandText = HashTableToSqlQry(tableName, fields, whereQry)
        saveRecords = cmd.ExecuteNonQuery
        cmd.Dispose()
    End Function

    ''' <summary>
    ''' Builds the SQL in one pass over the Hashtable. Each key's name and value are appended in the
    ''' same iteration, so they stay aligned whatever order the Hashtable enumerates in. For
    ''' example, {Name:"'Ann'", Age:"30"} with no clause gives INSERT INTO T(Name,Age) VALUES
    ''' ('Ann',30). With clause Id=1 it gives UPDATE T SET Name = 'Ann',Age = 30 WHERE Id=1.
    ''' </summary>
    Private Function HashTableToSqlQry(ByVal tableName As String, ByVal fields As Hashtable, Optional ByVal whereClause As String = "") As String

        Dim fieldsNames As New StringBuilder
        Dim fieldValues As New StringBuilder
        Dim sqlQry As New StringBuilder

        Dim enu As IDictionaryEnumerator = fields.GetEnumerator

        While enu.MoveNext
            Dim fieldData As DictionaryEntry = enu.Current

            If String.IsNullOrEmpty(whereClause) Then ''new run if whereClause is empty
                fieldsNames.Append(fieldData.Key)
                fieldsNames.Append(",")
            Else
                fieldValues.Append(fieldData.Key & " = ")
            End If

            ' Both Nothing and a value whose text is empty become the SQL literal NULL. An empty
            ' string therefore cannot be stored through this path.
            If IsNothing(fieldData.Value) Then
                fieldValues.Append("NULL")
                fieldValues.Append(",")
            Else
                If String.IsNullOrEmpty(fieldData.Value.ToString) Then
                    fieldValues.Append("NULL")
                    fieldValues.Append(",")

                Else
                    fieldValues.Append(fieldData.Value)
                    fieldValues.Append(",")
                End If
            End If


        End While

        ' Each entry appends a trailing comma, so the last character is removed once the loop
        ' ends. An empty Hashtable leaves both builders empty, giving INSERT INTO T() VALUES ( ).
        If Not fieldsNames.Length = 0 Then
            fieldsNames.Remove(fieldsNames.Length - 1, 1)

        End If

        If Not fieldValues.Length = 0 Then
            fieldValues.Remove(fieldValues.Length - 1, 1)
        End If

        If String.IsNullOrEmpty(whereClause) Then
            sqlQry.Append("INSERT INTO " & tableName & "(")
            sqlQry.Append(fieldsNames.ToString & ")")

            sqlQry.AppendLine(" VALUES (")
            sqlQry.AppendLine(fieldValues.ToString & ")")

        Else

            sqlQry.Append("UPDATE " & tableName & " SET ")
            sqlQry.Append(fieldValues)
            sqlQry.AppendLine(" WHERE " & whereClause)
        End If
        Return sqlQry.ToString

    End Function

    ''' <summary>
    ''' Returns the first table filled by the adapter. If the query yields no result set, a new
    ''' empty DataTable is returned instead of Nothing.
    ''' </summary>
    Public Function getDataTable(ByVal sqlQry As String, Optional ByRef conVal As OleDbConnection = Nothing, Optional ByVal sqlTran As OleDbTransaction = Nothing) As DataTable
        Dim dt As DataTable
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim cmd As OleDbCommand

        ds = New DataSet
        dt = New DataTable
        cmd = New OleDbCommand

        ''Assign transaction if sqlTran is not nothing
        If Not IsNothing(sqlTran) Then
            cmd.Transaction = sqlTran
        End If

        ''connection 
        If IsNothing(conVal) Then
            cmd.Connection = conSchool
        Else
            cmd.Connection = conVal
        End If

        cmd.CommandText = sqlQry
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)
        If ds.Tables.Count > 0 Then dt = ds.Tables(0)

        getDataTable = dt
    End Function

    ''' <summary>
    ''' WHERE 1=1 lets an optional clause always be joined with AND. For example,
    ''' ("Users","Name","Id=5") runs SELECT Name FROM Users WHERE 1=1 AND Id=5. ExecuteScalar
    ''' returns the first column of the first row, Nothing when there are no rows, and DBNull for a
    ''' null value.
    ''' </summary>
    Public Function getValue(ByVal tableName As String, ByVal fieldName As String, Optional ByVal whereClause As String = "", Optional ByRef conVal As OleDbConnection = Nothing, Optional ByVal sqlTran As OleDbTransaction = Nothing) As Object
        Dim sqlQry As String
        sqlQry = " SELECT  " & fieldName & " FROM " & tableName & " WHERE 1=1 "

        If Not String.IsNullOrEmpty(whereClause) Then 'not null then attach to the sql stack
            sqlQry = sqlQry & " AND " & whereClause
        End If
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand

        ''Assign transaction if sqlTran is not nothing
        If Not IsNothing(sqlTran) Then
            cmd.Transaction = sqlTran
        End If
        ''connection 
        If IsNothing(conVal) Then
            cmd.Connection = conSchool
        Else
            cmd.Connection = conVal
        End If
        cmd.CommandText = sqlQry
        getValue = cmd.ExecuteScalar
    End Function

    ''' <summary>
    ''' The condition is spliced verbatim after WHERE, so it must be valid SQL. The signature gives
    ''' no way to issue an unconditional delete.
    ''' </summary>
    Sub deleteRecords(ByVal tableName As String, ByVal WhereCodition As String, Optional ByVal conVal As Object = Nothing, Optional ByVal tranOb As Object = Nothing)
        Dim qry As String
        qry = "DELETE FROM " & tableName & " WHERE " & WhereCodition

        Dim cmd As OleDbCommand
        If conVal Is Nothing Then
            cmd = New OleDbCommand(qry, conSchool)
        Else
            cmd = New OleDbCommand(qry, conVal)
        End If

        If tranOb IsNot Nothing Then
            cmd.Transaction = tranOb
        End If

        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Looks up the id for a text value, which is passed through strSQL before being placed in the
    ''' query. It returns the id from the first matching row, or -1 when no row matches. The lookup
    ''' always runs on conSchool.
    ''' </summary>
    Function findInMaster(ByVal tableName As String, ByVal strFieldName As String, ByVal idFieldName As String, ByVal strValue As String) As Long
        Dim qry As String
        qry = "SELECT " & idFieldName & " FROM " & tableName & " WHERE " & strFieldName & "=" & strSQL(strValue)
        Dim cmd As New OleDbCommand(qry, conSchool)
        Dim data As OleDbDataReader
        data = cmd.ExecuteReader


        If data.Read Then
            findInMaster = data.GetValue(0)
        Else
            findInMaster = -1
        End If

        data.Close()


    End Function


    ''' <summary>
    ''' Inserts a new value with an id from getNewUnreservedId, so the id is at least 101, and
    ''' returns that id. When tranOb is supplied, both the MAX lookup and the insert run inside that
    ''' transaction. The command always runs on conSchool.
    ''' </summary>
    Function addToMaster(ByVal tableName As String, ByVal strFieldName As String, ByVal idFieldName As String, ByVal strValue As String, Optional ByVal tranOb As Object = Nothing) As Long
        Dim newId As Long
        Dim qry As String
        If tranOb Is Nothing Then
            newId = getNewUnreservedId(idFieldName, tableName)
        Else
            newId = getNewUnreservedId(idFieldName, tableName, , tranOb)

        End If

        qry = "INSERT INTO  " & tableName & "(" & idFieldName & "," & strFieldName & ") VALUES ( " & newId & "," & strSQL(strValue) & ")"

        Dim cmd As New OleDbCommand(qry, conSchool)

        If tranOb IsNot Nothing Then
            cmd.Transaction = tranOb
        End If

        cmd.ExecuteNonQuery()
        addToMaster = newId
    End Function

    ''' <summary>
    ''' Unlike getDataTable, this keeps every result set the query produces, one DataTable per set.
    ''' </summary>
    Function getDataSet(ByVal sqlQry As String, Optional ByRef conVal As OleDbConnection = Nothing, Optional ByVal sqlTran As OleDbTransaction = Nothing) As DataSet
        Dim ds As DataSet
        Dim da As OleDbDataAdapter
        Dim cmd As OleDbCommand

        ds = New DataSet
        cmd = New OleDbCommand

        ''Assign transaction if sqlTran is not nothing
        If Not IsNothing(sqlTran) Then
            cmd.Transaction = sqlTran
        End If

        ''connection 
        If IsNothing(conVal) Then
            cmd.Connection = conSchool
        Else
            cmd.Connection = conVal
        End If

        cmd.CommandText = sqlQry
        da = New OleDbDataAdapter(cmd)
        da.Fill(ds)

        getDataSet = ds
    End Function
    ''' <summary>
    ''' Asks the database behind conReg for its current date through SELECT DATE(). It formats that
    ''' date as a two-digit day, an abbreviated month name and a four-digit year, separated by
    ''' slashes.
    ''' </summary>
    Public Function getServerDate() As String
        Dim dt As DataTable
        getServerDate = ""
        dt = getDataTable("SELECT DATE()", conReg)
        getServerDate = Format(dt.Rows(0)(0), "dd/MMM/yyyy")
    End Function

    ''' <summary>
    ''' SELECT 1 returns 1 when any row matches, and ExecuteScalar returns Nothing when none does.
    ''' Nothing compared with 1 is False. With the default clause 1=1, this reports whether the
    ''' table has any rows at all. The query runs on conSchool.
    ''' </summary>
    Function isExistingRecord(ByVal strTableName As String, Optional ByVal strWhereClause As String = "1=1", Optional ByVal sqlTran As OleDbTransaction = Nothing) As Boolean
        Dim sqlQry As String
        Dim sqlCmd As OleDbCommand
        sqlQry = "SELECT 1 FROM " & strTableName & " Where " & strWhereClause
        sqlCmd = New OleDbCommand(sqlQry, conSchool)
        If Not IsNothing(sqlTran) Then
            sqlCmd.Transaction = sqlTran
        End If

        If sqlCmd.ExecuteScalar = 1 Then
            isExistingRecord = True
        Else
            isExistingRecord = False
        End If
    End Function

    ''' <summary>
    ''' Upserts one setting for this application, keyed by form name and setting name. It first
    ''' reads the row to choose between UPDATE and INSERT. Any failure is swallowed after disposing,
    ''' so the caller gets no signal.
    ''' </summary>
    Public Sub setFormOptions(ByVal Settings As String, ByVal value As String, ByVal formName As String)
        Dim qry As String
        Dim da As OleDbDataAdapter
        Dim data As New DataSet
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand
        Try
            qry = "SELECT SValue From SystemSettings  WHERE APPName='RALLEREL' AND FormName=? AND Settings=?"
            cmd.CommandText = qry
            cmd.Connection = conReg
            cmd.Parameters.AddWithValue("@FormName", If(formName, ""))
            cmd.Parameters.AddWithValue("@Settings", If(Settings, ""))
            da = New OleDbDataAdapter(cmd)
            da.Fill(data)
            da.Dispose()
            If data.Tables(0).Rows.Count > 0 Then
                qry = "UPDATE SystemSettings SET SValue=? WHERE APPName='RALLEREL' AND FormName=? AND Settings=?"
            Else
                qry = "INSERT INTO SystemSettings(APPName,FormName,Settings,SValue)  VALUES( 'RALLEREL',?,?,?)"
            End If
            cmd = New OleDbCommand(qry, conReg)
            ' The parameter order differs between the two statements because OleDb binds by
            ' position. The UPDATE puts SValue first, while the INSERT puts it last.
            If data.Tables(0).Rows.Count > 0 Then
                cmd.Parameters.AddWithValue("@SValue", If(value, ""))
                cmd.Parameters.AddWithValue("@FormName", If(formName, ""))
                cmd.Parameters.AddWithValue("@Settings", If(Settings, ""))
            Else
                cmd.Parameters.AddWithValue("@FormName", If(formName, ""))
                cmd.Parameters.AddWithValue("@Settings", If(Settings, ""))
                cmd.Parameters.AddWithValue("@SValue", If(value, ""))
            End If
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            da.Dispose()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored value, or defaultValue when no row exists or the query fails. This makes
    ''' it safe to call before setFormOptions has ever saved the setting.
    ''' </summary>
    Public Function getFormOptions(ByVal Settings As String, ByVal formName As String, Optional defaultValue As String = "") As String
        Dim qry As String
        Dim da As OleDbDataAdapter
        Dim data As New DataSet
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand
        Try
            qry = "SELECT SValue From SystemSettings  WHERE APPName='RALLEREL' AND FormName=? AND Settings=?"
            cmd.CommandText = qry
            cmd.Connection = conReg
            cmd.Parameters.AddWithValue("@FormName", If(formName, ""))
            cmd.Parameters.AddWithValue("@Settings", If(Settings, ""))
            da = New OleDbDataAdapter(cmd)
            da.Fill(data)
            da.Dispose()
            If data.Tables(0).Rows.Count > 0 Then
                getFormOptions = data.Tables(0).Rows(0)("SValue").ToString
            Else
                getFormOptions = defaultValue
            End If
        Catch ex As Exception
            getFormOptions = defaultValue
            If da IsNot Nothing Then da.Dispose()
            cmd.Dispose()
        End Try
    End Function

End Module

Module mdlDataGridView
    Private Const SM_CXVSCROLL = 2

    Public Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Long) As Long


    ''' <summary>
    ''' Appends one column per header text, named Col0, Col1 and so on. Numbering restarts at Col0
    ''' on every call, even if the grid already has columns.
    ''' </summary>
    Public Sub uDgdfillHeader(ByVal dgd As DataGridView, ParamArray strStrings() As String)
        Dim i As Integer = 0
        Dim element As Object
        For Each element In strStrings
            dgd.Columns().Add("Col" & i, element)
            i = i + 1
        Next
    End Sub


    ''' <summary>
    ''' Treats the widths as relative weights of the grid width minus 22 pixels. For a 422-pixel
    ''' grid with weights 1 and 3, the unit is 400/4 = 100, giving columns 100 and 300 wide. A
    ''' weight of 0 hides its column. The weights map to columns by position, starting at 0.
    ''' </summary>
    Public Sub uDgdSetColumnWidthAuto(ByVal dgd As DataGridView, ParamArray widths() As Double)
        Dim colSum As Double
        Dim elem As Object
        For Each elem In widths
            colSum = colSum + elem
        Next
        Dim rowWidth As Double = (dgd.Width - 22) / colSum
        Dim idx As Integer = 0
        For Each elem In widths
            ' A width under the column's minimum is taken as the minimum (Mono refuses it otherwise).
            dgd.Columns(idx).Width = Math.Max(elem * rowWidth, dgd.Columns(idx).MinimumWidth)
            If elem = 0 Then
                dgd.Columns(idx).Visible = False

            End If
            idx = idx + 1
        Next

    End Sub

    ''' <summary>
    ''' Sets the same alignment on the cells and on the header of each listed column, so the header
    ''' lines up with its data.
    ''' </summary>
    Public Sub udgdColumnAlign(ByVal dgd As DataGridView, ByVal fAlign As DataGridViewContentAlignment, ParamArray fCols() As Integer)
        With dgd
            Dim colIdx As Integer
            For Each colIdx In fCols
                .Columns(colIdx).DefaultCellStyle.Alignment = fAlign
                .Columns(colIdx).HeaderCell.Style.Alignment = fAlign
            Next
        End With
    End Sub
    Public Sub udgdColumnNotSortable(ByVal dgd As DataGridView, ParamArray fCols() As Integer)
        Dim colIdx As Integer
        With dgd
            For Each colIdx In fCols
                .Columns(colIdx).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End With
    End Sub

    ''' <summary>
    ''' Scans rows 0 through lastRow inclusive in one column, using VB's loose equality on the cell
    ''' values. It returns True on the first match and the default False otherwise. lastRow is
    ''' usually taken from uDgdGetLastRow.
    ''' </summary>
    Public Function uDgdExist(ByVal dgd As DataGridView, ByVal searchColumn As Integer, ByVal lastRow As Integer, ByVal searchItem As Object) As Boolean
        Dim i As Integer
        With dgd
            For i = 0 To lastRow
                If .Item(searchColumn, i).Value = searchItem Then
                    uDgdExist = True
                    Exit For
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' Returns the index of the row just before the first blank cell in the column, or the last row
    ''' if none is blank. Trim turns a Nothing value into "", so empty cells count as blank. For
    ''' values "a","b","", the loop stops at i=2 and gives 1. An empty grid never enters the loop,
    ''' so i is 0 and the result is -1.
    ''' </summary>
    Public Function uDgdGetLastRow(ByVal dgd As DataGridView, ByVal Column As Integer) As Integer
        Dim i As Integer
        uDgdGetLastRow = -1
        With dgd
            For i = 0 To .RowCount - 1
                If Trim(.Item(Column, i).Value) = "" Then
                    uDgdGetLastRow = i - 1
                    Exit For
                End If
            Next
        End With
        ' This line sets the final result for both exits from the loop. After Exit For, i is the
        ' blank row's index. After a full pass, i equals RowCount.
        uDgdGetLastRow = i - 1
    End Function
    Public Sub udgdSetColumnBold(ByVal dgd As DataGridView, ByVal fontFamily As String, ByVal size As Decimal, ParamArray fCols() As Integer)
        Dim colIdx As Integer
        With dgd
            For Each colIdx In fCols
                ' A new Font is created for each listed column, bold in the given family and size.
                .Columns(colIdx).DefaultCellStyle.Font = New Font(fontFamily, Convert.ToSingle(size), FontStyle.Bold)
            Next
        End With
    End Sub
End Module

Module mdlDatePicker

    ''' <summary>
    ''' Each picker's Value is assigned through a late-bound Object, so the string is converted to a
    ''' Date at run time. Text that cannot be parsed as a date raises an error on the first picker.
    ''' </summary>
    Public Sub uDTPClear(ByVal dtValue As String, ParamArray DTPickers() As DateTimePicker)
        For Each element As Object In DTPickers
            element.value = dtValue
        Next
    End Sub

End Module
