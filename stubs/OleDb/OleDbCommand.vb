' Replacement of System.Data.OleDb for the Jet (Access) engine, which cannot run here: the
' program's OleDbCommand, OleDbParameter(Collection), OleDbDataReader and OleDbDataAdapter.
' Jet SQL is translated by JetSql and run by SQLite; "?" parameters are bound by position and
' values come back typed as Jet gives them (by the column's declared Jet type).
Imports System.Data.Common
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand

        Private _connection As OleDbConnection
        Private _transaction As OleDbTransaction
        Private ReadOnly _parameters As New OleDbParameterCollection
        Private _commandText As String = ""
        Private _statement As JetStatement

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            _connection = connection
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection, transaction As OleDbTransaction)
            CommandText = cmdText
            _connection = connection
            _transaction = transaction
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return _commandText
            End Get
            Set(value As String)
                _commandText = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' Timeout and command type are stored but never read, so text always runs as Jet SQL with
        ''' no time limit. The real class honors both.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Public Shadows Property Connection As OleDbConnection
            Get
                Return _connection
            End Get
            Set(value As OleDbConnection)
                _connection = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(value As DbConnection)
                _connection = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return _transaction
            End Get
            Set(value As OleDbTransaction)
                _transaction = value
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return _transaction
            End Get
            Set(value As DbTransaction)
                _transaction = CType(value, OleDbTransaction)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        ''' <summary>
        ''' Does nothing in this stub, unlike the real Cancel, which asks the provider to stop a
        ''' running command. Here every command has already finished by the time Run returns.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Does nothing in this stub, unlike the real Prepare, which builds a prepared version of
        ''' the command on the data source.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Public Shadows Function CreateParameter() As OleDbParameter
            Return New OleDbParameter()
        End Function

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return CreateParameter()
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Dim result As Integer = 0
            Run(Function(c)
                    result = c.ExecuteNonQuery()
                    If Not (c.CommandText.StartsWith("INSERT", StringComparison.OrdinalIgnoreCase) OrElse c.CommandText.StartsWith("UPDATE", StringComparison.OrdinalIgnoreCase) OrElse c.CommandText.StartsWith("DELETE", StringComparison.OrdinalIgnoreCase)) Then result = 0
                    Return Nothing
                End Function)
            Return result
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Dim reader = ExecuteReader()
            Try
                If reader.Read() AndAlso reader.FieldCount > 0 Then Return reader.GetValue(0)
                Return Nothing
            Finally
                reader.Close()
            End Try
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Dim reader As OleDbDataReader = Nothing
            Run(Function(c)
                    Using r = c.ExecuteReader()
                        reader = New OleDbDataReader(r, _statement)
                    End Using
                    Return Nothing
                End Function)
            If reader Is Nothing Then reader = New OleDbDataReader(Nothing, Nothing)
            If (behavior And CommandBehavior.CloseConnection) <> 0 Then reader.CloseConnection = _connection
            Return reader
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        ' Translates the text and runs each resulting statement; the last one is handed to work.
        Private Sub Run(work As Func(Of SqliteCommand, Object))
            If _connection Is Nothing Then Throw New InvalidOperationException("ExecuteReader: Connection property has not been initialized.")
            If _connection.Sqlite Is Nothing Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.")
            Dim values As New List(Of Object)
            For Each p As OleDbParameter In _parameters
                values.Add(p.Value)
            Next
            Try
                Dim statements = JetSql.Translate(_commandText, _connection.Sqlite, values)
                If statements.Count > 0 AndAlso statements(statements.Count - 1).ParameterCount > values.Count Then
                    Throw New OleDbException("No value given for one or more required parameters.")
                End If
                For i = 0 To statements.Count - 1
                    Using c = _connection.Sqlite.CreateCommand()
                        c.CommandText = statements(i).Sql
                        Dim tr = If(_transaction, _connection.CurrentTransaction)
                        If tr IsNot Nothing AndAlso tr.Sqlite IsNot Nothing Then c.Transaction = tr.Sqlite
                        For n = 0 To statements(i).ParameterCount - 1
                            Dim v As Object = If(n < values.Count, values(n), DBNull.Value)
                            c.Parameters.Add(New SqliteParameter("@p" & (n + 1), JetSql.ToStorage(v, statements(i).TrimParameter(n))))
                        Next
                        If i = statements.Count - 1 Then
                            _statement = statements(i)
                            work(c)
                        Else
                            c.ExecuteNonQuery()
                        End If
                    End Using
                Next
            Catch ex As OleDbException
                Throw
            Catch ex As SqliteException
                Throw New OleDbException(JetSql.Message(ex), ex)
            Catch ex As InvalidCastException
                Throw New OleDbException(ex.Message, ex)
            Catch ex As FormatException
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Copies only each parameter's name and value, so DbType, Size, Direction and the rest
        ''' fall back to their defaults. The real Clone clones every parameter whole.
        ''' </summary>
        Public Shadows Function Clone() As OleDbCommand
            Dim c As New OleDbCommand(_commandText, _connection, _transaction)
            For Each p As OleDbParameter In _parameters
                c.Parameters.AddWithValue(p.ParameterName, p.Value)
            Next
            Return c
        End Function
    End Class

    Public NotInheritable Class OleDbParameter
        Inherits DbParameter

        Public Sub New()
        End Sub

        ''' <summary>
        ''' DbType stays Object whatever the value is, while the real class infers its OleDbType and
        ''' DbType from the value.
        ''' </summary>
        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    Public NotInheritable Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _items As New List(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim p As New OleDbParameter(parameterName, value)
            _items.Add(p)
            Return p
        End Function

        Public Overloads Function Add(parameter As OleDbParameter) As OleDbParameter
            _items.Add(parameter)
            Return parameter
        End Function

        Public Overloads Function Add(parameterName As String, value As Object) As OleDbParameter
            Return AddWithValue(parameterName, value)
        End Function

        ''' <summary>
        ''' A null, or a parameter already in the list, is simply added, where the real collection
        ''' throws ArgumentNullException or ArgumentException.
        ''' </summary>
        Public Overloads Overrides Function Add(value As Object) As Integer
            _items.Add(CType(value, OleDbParameter))
            Return _items.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each v In values
                Add(v)
            Next
        End Sub

        Default Public Shadows Property Item(index As Integer) As OleDbParameter
            Get
                Return _items(index)
            End Get
            Set(value As OleDbParameter)
                _items(index) = value
            End Set
        End Property

        ''' <summary>
        ''' For a name not in the list, IndexOf gives -1 and List throws
        ''' ArgumentOutOfRangeException, where the real collection throws IndexOutOfRangeException.
        ''' </summary>
        Default Public Shadows Property Item(parameterName As String) As OleDbParameter
            Get
                Return _items(IndexOf(parameterName))
            End Get
            Set(value As OleDbParameter)
                _items(IndexOf(parameterName)) = value
            End Set
        End Property

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return _items
            End Get
        End Property

        Public Overrides Sub Clear()
            _items.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return _items.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(_items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return _items.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return _items(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return _items(IndexOf(parameterName))
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return _items.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return _items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            _items.Insert(index, CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            _items.Remove(TryCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            _items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            _items.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            _items(index) = CType(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            _items(IndexOf(parameterName)) = CType(value, OleDbParameter)
        End Sub
    End Class

    ' Holds the whole result, read at once, with every value typed as Jet would type it.
    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly _names As New List(Of String)
        Private ReadOnly _types As New List(Of Type)
        Private ReadOnly _rows As New List(Of Object())
        Private _position As Integer = -1
        Private _closed As Boolean
        Private ReadOnly _affected As Integer = -1
        Friend CloseConnection As OleDbConnection

        ''' <summary>
        ''' Reads every row up front instead of streaming as the real reader does, so a large result
        ''' is held whole in memory before the first Read.
        ''' </summary>
        Friend Sub New(r As SqliteDataReader, st As JetStatement)
            If r Is Nothing Then Return
            _affected = r.RecordsAffected
            If r.FieldCount = 0 Then Return
            Dim declared As New List(Of String)
            Dim expr = 1000
            For i = 0 To r.FieldCount - 1
                ' An expression without an alias is named Expr1000, Expr1001, ... as Jet names it.
                Dim name = r.GetName(i)
                ' SQLite marks a name repeated inside a bracketed join "Name:1"; Jet keeps the column's name.
                If System.Text.RegularExpressions.Regex.IsMatch(name, "^\w+:\d+$") Then name = name.Substring(0, name.IndexOf(":"c))
                If name = "" OrElse Char.IsDigit(name(0)) OrElse name.IndexOfAny("()'+-*/|@<>=".ToCharArray()) >= 0 Then
                    name = "Expr" & expr
                    expr += 1
                End If
                _names.Add(name)
                Dim dt As String = ""
                Try
                    dt = r.GetDataTypeName(i)
                Catch
                End Try
                declared.Add(dt)
            Next
            Dim raw As New List(Of Object())
            While r.Read()
                Dim vals(r.FieldCount - 1) As Object
                For i = 0 To r.FieldCount - 1
                    vals(i) = JetSql.ReadRaw(r, i)
                Next
                raw.Add(vals)
            End While
            For i = 0 To _names.Count - 1
                Dim t = JetSql.TypeOfDeclared(declared(i))
                If t Is Nothing AndAlso st IsNot Nothing AndAlso st.Decimals.Contains(i) Then t = GetType(Decimal)
                If t Is Nothing Then t = JetSql.InferType(raw, i)
                _types.Add(t)
            Next
            For Each vals In raw
                For i = 0 To vals.Length - 1
                    vals(i) = JetSql.ToJet(vals(i), _types(i))
                Next
                _rows.Add(vals)
            Next
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _names.Count
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _rows.Count > 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _closed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return _affected
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Function Read() As Boolean
            If _closed Then Throw New InvalidOperationException("Invalid attempt to call Read when reader is closed.")
            If _position < _rows.Count Then _position += 1
            Return _position < _rows.Count
        End Function

        Public Overrides Function NextResult() As Boolean
            _position = _rows.Count
            Return False
        End Function

        Public Overrides Sub Close()
            _closed = True
            If CloseConnection IsNot Nothing Then
                CloseConnection.Close()
                CloseConnection = Nothing
            End If
        End Sub

        Public Overrides Function GetValue(ordinal As Integer) As Object
            If _closed Then Throw New InvalidOperationException("Invalid attempt to read when reader is closed.")
            If _position < 0 OrElse _position >= _rows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
            Return _rows(_position)(ordinal)
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n = Math.Min(values.Length, FieldCount)
            For i = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return _names(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Dim i = _names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New IndexOutOfRangeException(name)
            Return i
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return _types(ordinal)
        End Function

        ''' <summary>
        ''' Returns the .NET type's name, such as Int32, while the real reader returns the
        ''' provider's type name, such as DBTYPE_I4.
        ''' </summary>
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return _types(ordinal).Name
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return GetValue(ordinal) Is DBNull.Value
        End Function

        ''' <summary>
        ''' These getters convert through Convert, so a value of another type is changed rather than
        ''' refused. The real reader does no conversion and throws InvalidCastException when the
        ''' stored type differs, and its GetGuid does not parse a string as this one does.
        ''' </summary>
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Dim b = CType(GetValue(ordinal), Byte())
            If buffer Is Nothing Then Return b.Length
            Dim n = CInt(Math.Min(length, b.Length - dataOffset))
            Array.Copy(b, dataOffset, buffer, bufferOffset, n)
            Return n
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Dim s = GetString(ordinal)
            If buffer Is Nothing Then Return s.Length
            Dim n = CInt(Math.Min(length, s.Length - dataOffset))
            s.CopyTo(CInt(dataOffset), buffer, bufferOffset, n)
            Return n
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return New Guid(GetString(ordinal))
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal), CultureInfo.CurrentCulture)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        ' The columns as Jet's reader describes them; DataTable.Load builds its columns from this.
        Public Overrides Function GetSchemaTable() As DataTable
            ' Gives only five columns, with ColumnSize -1 and AllowDBNull always True, where the
            ' real schema table also carries keys, precision, scale and more.
            Dim t As New DataTable("SchemaTable")
            t.Columns.Add("ColumnName", GetType(String))
            t.Columns.Add("ColumnOrdinal", GetType(Integer))
            t.Columns.Add("ColumnSize", GetType(Integer))
            t.Columns.Add("DataType", GetType(Type))
            t.Columns.Add("AllowDBNull", GetType(Boolean))
            For i = 0 To FieldCount - 1
                t.Rows.Add(_names(i), i, -1, _types(i), True)
            Next
            Return t
        End Function
    End Class

    Public NotInheritable Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As OleDbCommand)
            MyBase.SelectCommand = selectCommand
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            MyBase.SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            MyBase.SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return CType(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property
    End Class

End Namespace
