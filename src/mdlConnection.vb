' Opens the program's OLE DB connections and works out where its database lives. getPath reads the
' first PathSettings row from a Jet file under the startup folder and checks whether this machine
' is the stored server. It returns either a local path or a UNC path built from the server name,
' and it sets gServerName, gMachineName and gIsServer. setConnection reads gServerName and leaves
' Data Source out of its string when that is empty. The remaining helpers pick fields out of
' comma- or hyphen-separated text.
Imports System.Data.OleDb
Module mdlConnection
    Public conReg As New OleDbConnection
    Public conSchool As New OleDbConnection
    Public conCompany As OleDbConnection

    ''' <summary>
    ''' dt, con and cmd are shared across calls to getPath, and con stays open after getPath
    ''' returns.
    ''' </summary>
    Private dt As New DataTable
    Private con As New OleDbConnection
    Private cmd As New OleDbCommand
    Private strQry As String
    Private exePath As String
    Private strComputerName As String
    Private serverName As String
    Private strDBPath As String
    Private strCompName As String

    ''' <summary>
    ''' conval is ByRef As Object, so the caller's variable is replaced by the new connection. An
    ''' open one is closed first through late binding.
    ''' </summary>
    Public Sub setConnection(ByVal strDBName As String, ByRef conval As Object)
        Dim strConnection As String
        If gServerName = "" Then
            strConnection = "Persist Security Info=True; Password=" & Decrypt("§ši") & "; User ID=SA; Initial Catalog = " & strDBName
        Else
            strConnection = "Persist Security Info=True; Password=" & Decrypt("§ši") & "; User ID=SA; Initial Catalog = " & strDBName & "; Data SOURCE = " & gServerName
        End If
        If Not conval Is Nothing AndAlso conval.State = ConnectionState.Open Then
            conval.Close()
        End If
        conval = New OleDb.OleDbConnection(strConnection)
        conval.Open()
    End Sub
    ''' <summary>
    ''' Fields are counted from 0 after splitting on commas. For "SRV,12,3" this returns "SRV",
    ''' getLoginAccountsId returns "12" and getKeyType returns 3. A missing field gives "" or 0.
    ''' </summary>
    Public Function getLoginAccountsServerName(ByVal str As String) As String
        Dim arrtemp() As String
        arrtemp = Split(str, ",")
        If UBound(arrtemp, 1) <> -1 Then
            getLoginAccountsServerName = arrtemp(0)
        Else
            getLoginAccountsServerName = ""
        End If
    End Function
    Public Function getLoginAccountsId(ByVal str As String) As String
        Dim arrtemp() As String
        arrtemp = Split(str, ",")
        If UBound(arrtemp, 1) > 0 Then
            getLoginAccountsId = arrtemp(1)
        Else
            getLoginAccountsId = ""
        End If
    End Function
    Public Function getKeyType(ByVal str As String) As Integer
        Dim arrtemp() As String
        arrtemp = Split(str, ",")
        ' CInt throws when the third field is not numeric.
        If UBound(arrtemp, 1) > 1 Then
            getKeyType = CInt(arrtemp(2))
        Else
            getKeyType = 0
        End If
    End Function
    ''' <summary>
    ''' Takes the last two characters on each side of the first hyphen, so "AB12-CD34" gives "1234".
    ''' Text after a second hyphen is ignored, and with no hyphen arrtemp(1) does not exist and the
    ''' call throws.
    ''' </summary>
    Public Function getConShort(ByVal Desc As String) As String
        Dim arrtemp() As String
        arrtemp = Split(Desc, "-")
        getConShort = Microsoft.VisualBasic.Right(arrtemp(0), 2) + Microsoft.VisualBasic.Right(arrtemp(1), 2)
    End Function
    Public Function getPath() As String
        exePath = System.Windows.Forms.Application.StartupPath
        strComputerName = Environment.MachineName

        ' vBackFolder is 12, the length of "OLD VERSION_", and is used both to test for that
        ' suffix and to strip it from stored paths.
        Dim vBackFolder As Integer = Len("OLD VERSION_")

        ' The winServer password literal lost three characters in the source (they show as spaces,
        ' which Decrypt's Chr cannot take), and winServer as set up here has no password.
        strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + exePath + "\DEFAULTS\winServer;Persist Security Info=False"

        ' An open OleDbConnection does not allow its ConnectionString to change, so con is closed
        ' first.
        If Not con Is Nothing AndAlso con.State = ConnectionState.Open Then con.Close()
        con.ConnectionString = strQry
        con.Open()


        ' The machine name is stripped of null characters, trimmed and upper-cased so it can be
        ' compared with the upper-cased stored server name.
        strCompName = UCase(Trim(Replace(strComputerName, vbNullChar, "")))
        gMachineName = strCompName
        strQry = "SELECT * FROM PathSettings"
        dt = getDataTable(strQry, con)

        ' Only the first PathSettings row is used; with no rows the program shows an error and
        ' stops through End.
        If dt.Rows.Count > 0 Then
            gServerName = Decrypt(dt.Rows(0).Item("SERVERNAME"))
            strDBPath = Decrypt(uNullStr(dt.Rows(0).Item("DataBasePath")))
            ' A decrypted DataBasePath without a colon, and so without a drive letter, is rejected
            ' and the program ends.
            If InStr(strDBPath, ":") = 0 Then
                uMsgI("Database Mismatch!!!" & vbNewLine & "This Application is Compatible with Access Database." & vbNewLine & "Contact Software vendor.")
                End
            End If
            ' This machine counts as the server when the decrypted SERVERNAME matches its name.
            ' The local DataBasePath is then returned, minus the suffix if it has one.
            If UCase(Decrypt(dt.Rows(0).Item("SERVERNAME"))) = UCase(Trim(strCompName)) Then
                If Not Microsoft.VisualBasic.Right(Decrypt(uNullStr(dt.Rows(0).Item("DataBasePath"))), vBackFolder) = "OLD VERSION_" Then
                    strQry = "UPDATE PathSettings SET DATABASEPATH = '" & Encrypt(strDBPath & "OLD VERSION_") & "'"
                    cmd = New OleDbCommand(strQry)
                Else
                    ' For example, a stored "C:\Data\OLD VERSION_" becomes "C:\Data\".
                    strDBPath = Microsoft.VisualBasic.Left(Decrypt(uNullStr(dt.Rows(0).Item("DataBasePath"))), Len(Decrypt(uNullStr(dt.Rows(0).Item("DataBasePath")))) - vBackFolder)
                End If
                getPath = strDBPath
                gIsServer = True
            Else
                ' On a client, SHAREDDATAPATH is preferred when its raw value is non-empty, and it
                ' is used without removing any colon. Server SRV with "Data\" gives "\\SRV\Data\".
                serverName = Decrypt(dt.Rows(0).Item("SERVERNAME"))
                gIsServer = False
                Dim SharedDatabasePath As String
                SharedDatabasePath = uNullStr(dt.Rows(0).Item("SHAREDDATAPATH"))
                If SharedDatabasePath <> String.Empty Then
                    If Not Microsoft.VisualBasic.Right(Decrypt(uNullStr(dt.Rows(0).Item("SHAREDDATAPATH"))), vBackFolder) = "OLD VERSION_" Then
                        strDBPath = Decrypt(uNullStr(dt.Rows(0).Item("SHAREDDATAPATH")))
                        strQry = "UPDATE PathSettings SET SHAREDDATAPATH = '" & Encrypt(strDBPath & "OLD VERSION_") & "'"
                        cmd = New OleDbCommand(strQry)
                    Else
                        strDBPath = Microsoft.VisualBasic.Left(Decrypt(uNullStr(dt.Rows(0).Item("SHAREDDATAPATH"))), Len(Decrypt(uNullStr(dt.Rows(0).Item("SHAREDDATAPATH")))) - vBackFolder)
                    End If
                    getPath = "\\" + Decrypt(dt.Rows(0).Item("SERVERNAME")) + "\" + strDBPath
                Else
                    ' The suffix is cut when the stored path ends in it. The drive colon is then
                    ' removed, so "D:\Data\OLD VERSION_"
                    ' gives "\\SRV\D\Data\".
                    If Microsoft.VisualBasic.Right(strDBPath, vBackFolder) = "OLD VERSION_" Then
                        strDBPath = Microsoft.VisualBasic.Left(Decrypt(uNullStr(dt.Rows(0).Item("DataBasePath"))), Len(Decrypt(uNullStr(dt.Rows(0).Item("DataBasePath")))) - vBackFolder)
                    End If
                    getPath = "\\" + Decrypt(dt.Rows(0).Item("SERVERNAME")) + "\" + Replace(Trim(strDBPath), ":", "")
                End If
            End If
        Else
            MsgBox("Server Path is not found in Server Settings.", MsgBoxStyle.Critical)
            End
        End If
    End Function

End Module
