' SetupData: the setup command of RALLEREL's data. It makes the three kinds of Access file the program
' reads as SQLite databases for the Jet replacement (stubs/OleDb), from the schema and seed files
' beside it (src/Data/*.sql):
'   <programFolder>/DEFAULTS/winServer      winServer.sql + seed-winServer*.sql
'   <runFolder>/RALLEREL/DATA/Register.mdb  Register.sql  + seed-Register*.sql
'   <runFolder>/RALLEREL/DATA/SCHOOL<yy><yy>.mdb, one per AcademicYear row of Register.mdb,
'                                           School.sql    + seed-School*.sql
' It also makes, under <runFolder> where the program's C:\ paths land (MONO_IOMAP), the folders the
' program writes into or checks for without making them: C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\<the
' seeded INSTALLATION-ID> (Upload to Web) and C:\LORRATRA\TOWEB\RALLEREL\markUpload (toWeb's Mark Entry Upload).
' Seed files run in name order. Existing files are replaced. The seed SQL may call ENC(text), the
' program's own Encrypt (mdlPassword.vb), and MACHINE(), this machine's name as getPath compares it.
' Usage: mono SetupData.exe <programFolder> <runFolder>
Imports Mono.Data.Sqlite

Public Module SetupData

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("Usage: SetupData.exe <programFolder> <runFolder>")
            Return 2
        End If
        Try
            Dim made As List(Of String) = Run(args(0), args(1))
            For Each f As String In made
                Console.WriteLine(f)
            Next
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Makes fresh data for a program folder and a run folder and returns the files made. The SQL
    ''' files are read from sqlFolder, by default the "sql" folder beside this assembly.
    ''' </summary>
    Public Function Run(ByVal programFolder As String, ByVal runFolder As String, Optional ByVal sqlFolder As String = "") As List(Of String)
        If sqlFolder = "" Then sqlFolder = Path.Combine(Path.GetDirectoryName(GetType(SetupData).Assembly.Location), "sql")
        SqliteFunction.RegisterFunction(GetType(EncFunction))
        SqliteFunction.RegisterFunction(GetType(MachineFunction))

        Dim made As New List(Of String)
        Dim dataFolder As String = Path.Combine(Path.Combine(runFolder, "RALLEREL"), "DATA")
        made.Add(MakeDatabase(Path.Combine(Path.Combine(programFolder, "DEFAULTS"), "winServer"), sqlFolder, "winServer"))
        Dim register As String = MakeDatabase(Path.Combine(dataFolder, "Register.mdb"), sqlFolder, "Register")
        made.Add(register)

        Dim years As New List(Of String)
        Using con As New SqliteConnection("Data Source=" & register)
            con.Open()
            Using cmd As New SqliteCommand("SELECT SValue FROM Params WHERE SKey='INSTALLATION-ID'", con)
                Directory.CreateDirectory(Path.Combine(runFolder, "C:", "LORRATRA", "TOWEB", "ESSONLINE", "UPLOADS", CStr(cmd.ExecuteScalar())))
            End Using
            Directory.CreateDirectory(Path.Combine(runFolder, "C:", "LORRATRA", "TOWEB", "RALLEREL", "markUpload"))
            Using cmd As New SqliteCommand("SELECT Description FROM AcademicYear ORDER BY AcademicYearID", con)
                Using rd As SqliteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        years.Add(rd.GetString(0))
                    End While
                End Using
            End Using
        End Using
        For Each year As String In years
            made.Add(MakeDatabase(Path.Combine(dataFolder, "SCHOOL" & getConShort(year) & ".mdb"), sqlFolder, "School"))
        Next
        Return made
    End Function

    ''' <summary>
    ''' The year file's short name, as mdlConnection.getConShort gives it: "2019-2020" gives "1920".
    ''' </summary>
    Private Function getConShort(ByVal Desc As String) As String
        Dim arrtemp() As String = Split(Desc, "-")
        Return Right(arrtemp(0), 2) & Right(arrtemp(1), 2)
    End Function

    Private Function MakeDatabase(ByVal file As String, ByVal sqlFolder As String, ByVal name As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Dim scripts As New List(Of String)
        scripts.Add(Path.Combine(sqlFolder, name & ".sql"))
        Dim seeds As String() = Directory.GetFiles(sqlFolder, "seed-" & name & "*.sql")
        Array.Sort(seeds, StringComparer.Ordinal)
        scripts.AddRange(seeds)
        Using con As New SqliteConnection("Data Source=" & file)
            con.Open()
            Using tran As SqliteTransaction = con.BeginTransaction()
                For Each script As String In scripts
                    Using cmd As New SqliteCommand(IO.File.ReadAllText(script), con, tran)
                        Try
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                            Throw New Exception(Path.GetFileName(script) & ": " & ex.Message, ex)
                        End Try
                    End Using
                Next
                tran.Commit()
            End Using
        End Using
        Return file
    End Function

    ''' <summary>ENC(text): the text as the program's Encrypt stores it.</summary>
    <SqliteFunction(Name:="ENC", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class EncFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return Encrypt(CStr(args(0)))
        End Function
    End Class

    ''' <summary>MACHINE(): this machine's name as getPath compares it (upper case).</summary>
    <SqliteFunction(Name:="MACHINE", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Public Class MachineFunction
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return UCase(Trim(Replace(Environment.MachineName, vbNullChar, "")))
        End Function
    End Class

End Module
