' Replacement of System.Data.OleDb for the Jet (Access) engine, which cannot run here: the
' program's OleDbConnection, OleDbTransaction and OleDbException, handing storage to SQLite
' (Mono.Data.Sqlite). Each .mdb named by "Data Source=" is an SQLite file at that path.
' The database password in the connection string is not needed and is ignored.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection

        Private _connectionString As String = ""
        Private _path As String = ""
        Friend Sqlite As SqliteConnection
        Friend CurrentTransaction As OleDbTransaction

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                If State <> ConnectionState.Closed Then
                    Throw New InvalidOperationException("Not allowed to change the 'ConnectionString' property. The connection's current state is open.")
                End If
                _connectionString = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return SourceFromConnectionString()
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Sqlite Is Nothing Then Return ConnectionState.Closed
                Return ConnectionState.Open
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Sub Open()
            If Sqlite IsNot Nothing Then
                Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            End If
            Dim source = SourceFromConnectionString()
            If source = "" Then Throw New OleDbException("Could not find installable ISAM.")
            _path = MapPath(source)
            If _path Is Nothing Then Throw New OleDbException("Could not find file '" & source & "'.")
            JetFunctions.Register()
            Dim cn As New SqliteConnection("Data Source=" & _path & ";Version=3;Default Timeout=30")
            Try
                cn.Open()
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = "PRAGMA busy_timeout=30000"
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                cn.Dispose()
                Throw New OleDbException(ex.Message)
            End Try
            Sqlite = cn
        End Sub

        Public Overrides Sub Close()
            If Sqlite Is Nothing Then Return
            If CurrentTransaction IsNot Nothing Then
                Try
                    CurrentTransaction.Rollback()
                Catch
                End Try
            End If
            Sqlite.Close()
            Sqlite.Dispose()
            Sqlite = Nothing
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return BeginTransaction(IsolationLevel.ReadCommitted)
        End Function

        Public Shadows Function BeginTransaction(isolationLevel As IsolationLevel) As OleDbTransaction
            If Sqlite Is Nothing Then Throw New InvalidOperationException("BeginTransaction requires an open and available Connection. The connection's current state is closed.")
            If CurrentTransaction IsNot Nothing Then Throw New InvalidOperationException("OleDbConnection does not support parallel transactions.")
            CurrentTransaction = New OleDbTransaction(Me, Sqlite.BeginTransaction(), isolationLevel)
            Return CurrentTransaction
        End Function

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return BeginTransaction(isolationLevel)
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Private Function SourceFromConnectionString() As String
            For Each part In _connectionString.Split(";"c)
                Dim eq = part.IndexOf("="c)
                If eq > 0 AndAlso String.Equals(part.Substring(0, eq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Return part.Substring(eq + 1).Trim().Trim(""""c)
                End If
            Next
            Return ""
        End Function

        ' "X:\a\b\File.mdb" is read as "./a/b/File.mdb" under the working folder, "\" as "/",
        ' and each part of the path is matched to an existing entry without regard to case.
        Friend Shared Function MapPath(source As String) As String
            Dim p = source.Replace("\"c, "/"c)
            If p.Length >= 2 AndAlso p(1) = ":"c AndAlso Char.IsLetter(p(0)) Then p = "." & If(p.Length > 2 AndAlso p(2) = "/"c, "", "/") & p.Substring(2)
            Dim current As String = If(p.StartsWith("/"), "/", ".")
            For Each part In p.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
                If part = "." Then Continue For
                If part = ".." Then
                    current = Path.Combine(current, "..")
                    Continue For
                End If
                Dim exact = Path.Combine(current, part)
                If File.Exists(exact) OrElse Directory.Exists(exact) Then
                    current = exact
                    Continue For
                End If
                If Not Directory.Exists(current) Then Return Nothing
                Dim found As String = Nothing
                For Each entry In Directory.GetFileSystemEntries(current)
                    If String.Equals(Path.GetFileName(entry), part, StringComparison.OrdinalIgnoreCase) Then
                        found = entry
                        Exit For
                    End If
                Next
                If found Is Nothing Then Return Nothing
                current = found
            Next
            If Not File.Exists(current) Then Return Nothing
            Return current
        End Function
    End Class

    Public NotInheritable Class OleDbTransaction
        Inherits DbTransaction

        Private _connection As OleDbConnection
        Private _sqlite As SqliteTransaction
        Private _isolation As IsolationLevel

        Friend Sub New(connection As OleDbConnection, sqlite As SqliteTransaction, isolation As IsolationLevel)
            _connection = connection
            _sqlite = sqlite
            _isolation = isolation
        End Sub

        Public Shadows ReadOnly Property Connection As OleDbConnection
            Get
                Return _connection
            End Get
        End Property

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return _isolation
            End Get
        End Property

        Friend ReadOnly Property Sqlite As SqliteTransaction
            Get
                Return _sqlite
            End Get
        End Property

        Public Overrides Sub Commit()
            Finish(True)
        End Sub

        Public Overrides Sub Rollback()
            Finish(False)
        End Sub

        Private Sub Finish(commit As Boolean)
            If _sqlite Is Nothing Then Throw New InvalidOperationException("This OleDbTransaction has completed; it is no longer usable.")
            Try
                If commit Then _sqlite.Commit() Else _sqlite.Rollback()
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message)
            Finally
                _sqlite.Dispose()
                _sqlite = Nothing
                If _connection IsNot Nothing AndAlso _connection.CurrentTransaction Is Me Then _connection.CurrentTransaction = Nothing
            End Try
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _sqlite IsNot Nothing Then
                Try
                    Finish(False)
                Catch
                End Try
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ' Errors of the engine; ErrorCode is Jet's DB_E_ERRORSINCOMMAND (0x80040E14).
    <Serializable>
    Public NotInheritable Class OleDbException
        Inherits DbException

        Public Sub New(message As String)
            MyBase.New(message, &H80040E14)
        End Sub

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
            HResult = &H80040E14
        End Sub
    End Class

End Namespace
