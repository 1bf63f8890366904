' Gathers shared helpers for the forms: checks on phone numbers and e-mail lists, text and number
' formatting, and builders that turn values into quoted SQL literals and LIKE filters. The lookup
' functions splice those literals into OleDb queries. They run against the connection passed in or
' the global conSchool and conReg connections. Overloads that take an OleDbTransaction must be
' given the transaction that is open on that connection. Settings, permissions and version data
' come from tables and the current user's registry, and the version check can start a patch or end
' the program. Web transfers and login-session failures report back through the mark-entry and
' login forms and the mdlMsgBox helpers.
Imports System.Data.OleDb
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json

Module mdlGeneral
    ''' <summary>
    ''' Module-wide query text and command, used by isPatchExistTrialMarkEntry. Each call overwrites
    ''' both, so they hold only the last query. Functions that declare their own strQry or cmd
    ''' shadow these.
    ''' </summary>
    Dim strQry As String
    Dim cmd As New OleDbCommand
    ''' <summary>
    ''' Accepts one or more comma-separated numbers. Each must be 10 digits, a 0 followed by 10
    ''' digits, or 91 followed by 10 digits, and any space fails. For example,
    ''' 1234567890,911234567890 passes, while 1234567890, 0123 fails.
    ''' </summary>
    Public Function checkMobileValid(ByVal strMobileNo As String) As Boolean
        Dim strPattern As String = "^((\d{10}|0\d{10}|91\d{10})((,(\d{10}|0\d{10}|91\d{10}))+)?)$"
        If Regex.IsMatch(strMobileNo, strPattern) = False Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Stricter form of checkMobileValid: every comma-separated entry must be 91 followed by
    ''' exactly 10 digits, so a bare 10-digit number is rejected.
    ''' </summary>
    Public Function checkMobileCodeValid(ByVal strMobileNo As String) As Boolean
        Dim strPattern As String = "^((91\d{10})((,(91\d{10}))+)?)$"
        If Regex.IsMatch(strMobileNo, strPattern) = False Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Collapses runs of blank lines into single line breaks. The loop is needed because one
    ''' Replace pass only handles non-overlapping pairs: three CRLFs in a row become two after the
    ''' first pass and one after the second.
    ''' </summary>
    Public Function removeEnter(ByVal txt As String) As String
        Do While InStr(txt, vbCrLf & vbCrLf, CompareMethod.Text) > 0
            txt = Replace(txt, vbCrLf & vbCrLf, vbCrLf)
        Loop
        Return txt
    End Function
    ''' <summary>
    ''' Formats to two decimals with no thousands separators, because the last argument turns
    ''' grouping off. So 1234.5 gives 1234.50, which the callers below convert straight back to
    ''' numbers.
    ''' </summary>
    Public Function formatToCurrency(ByVal Amt) As String
        formatToCurrency = FormatNumber(Amt, 2, TriState.UseDefault, TriState.UseDefault, TriState.False)
    End Function
    ''' <summary>
    ''' Rounds halves upward. A fractional part of 0.5 or more falls in the first Case range and
    ''' yields Int(fig)+1; anything smaller gives Int(fig). For 2.5 the range is 2.5 to 3, so 3
    ''' comes back. For -2.5, Int gives -3, the range is -2.5 to -2, and -2 comes back. The number
    ''' is returned as text.
    ''' </summary>
    Public Function ourRound(ByVal fig As Double) As String
        Select Case fig
            Case Int(fig) + 0.5 To Int(fig + 1)
                ourRound = Int(fig) + 1
            Case Else
                ourRound = Int(fig)
        End Select
    End Function
    ''' <summary>
    ''' The range Int(fig) to Int(fig)+1 contains every value of fig, so the first Case always
    ''' matches and the result is Int(fig)+1: 3.2 and 3.0 both give 4, returned as text.
    ''' </summary>
    Public Function RoundNextInt(ByVal fig As Double) As String
        Select Case fig
            Case Int(fig) + 0.0 To Int(fig + 1)
                RoundNextInt = Int(fig) + 1
            Case Else
                RoundNextInt = Int(fig)
        End Select
    End Function
    ''' <summary>
    ''' Word-wraps str into lines ending with cutBy. If the character just past length is a space,
    ''' the line is cut there and the next line starts with that space. Otherwise the cut falls
    ''' after the last space within the limit, and that space stays at the end of the line. For aaa
    ''' bbb ccc with length 5, the result is aaa , bbb and ccc joined by line feeds.
    ''' </summary>
    Public Function cutString(ByVal str As String, ByVal length As Integer, Optional ByVal cutBy As String = vbLf) As String
        Dim newMe, sent As String, stopper As Integer
        newMe = str
        stopper = 0
        cutString = ""
        Do While Len(newMe) > length
            sent = Left(newMe, length)
            If Mid(newMe, length + 1, 1) = " " Then
                sent = sent & cutBy
                cutString = cutString & sent
                newMe = Right(newMe, Len(newMe) - length)
            Else
                cutString = cutString & Mid(newMe, 1, InStrRev(newMe, " ", length)) & cutBy
                newMe = Mid(newMe, InStrRev(newMe, " ", length) + 1)
            End If
            stopper = stopper + 1
            ' A word longer than length has no space to cut at. InStrRev then returns 0, nothing
            ' is consumed and the loop would never end. After 200 passes the original text is
            ' returned unwrapped, which also happens to text needing more than 200 lines.
            If stopper > 200 Then
                cutString = str
                Exit Function
            End If
        Loop
        If Len(newMe) <> 0 Then cutString = cutString & newMe
    End Function
    ''' <summary>
    ''' Turns a value into a quoted SQL string literal: single quotes are doubled and outer spaces
    ''' trimmed, so O'Neil with a trailing space becomes 'O''Neil'. Most text values spliced into
    ''' queries in this module pass through here.
    ''' </summary>
    Public Function strSQL(ByVal str As Object) As String
        strSQL = "'" & Trim(Replace(str, "'", "''")) & "'"
    End Function

    ''' <summary>
    ''' Same escaping and trimming as strSQL but without the surrounding quotes, for callers that
    ''' add their own.
    ''' </summary>
    Public Function strSQL1(ByVal str As Object) As String
        Dim tmpStr As String
        tmpStr = Trim(Replace(str, "'", "''")) & ""
        If tmpStr Is Nothing Then tmpStr = ""
        strSQL1 = tmpStr
    End Function
    ''' <summary>
    ''' Converts each argument to text, joins them with commas and then cuts off the trailing comma.
    ''' SaveFormSettings uses it for its INSERT value list. Called with no arguments, Left gets a
    ''' length of -1 and raises an ArgumentException.
    ''' </summary>
    Public Function strCSV(ByVal ParamArray strValues() As Object) As String
        Dim val As Object
        strCSV = ""
        For Each val In strValues
            strCSV = strCSV & val & ","
        Next
        strCSV = Left(strCSV, Len(strCSV) - 1)
    End Function

    ''' <summary>
    ''' Builds an optional prefix filter. Empty or blank input gives an empty string, so the result
    ''' can be appended without a check. For str Ra and field Name the result is AND Name LIKE 'Ra%'
    ''' with a leading space.
    ''' </summary>
    Public Function uStrAND(ByVal str As Object, ByVal fldname As Object) As String

        uStrAND = ""
        If Len(Trim(str)) > 0 Then uStrAND = " AND " & fldname & " LIKE '" & Replace(str, "'", "''") & "%'"

    End Function
    ''' <summary>
    ''' Drops the first four characters of non-blank text. The prefix from uStrAND (a space plus
    ''' AND) and the one from uStrOR (two spaces plus OR) are each four characters long, so this
    ''' strips the leading connective from a clause that must stand first.
    ''' </summary>
    Public Function uStrCut(ByVal str As Object) As String

        uStrCut = ""
        If Len(Trim(str)) > 0 Then uStrCut = Microsoft.VisualBasic.Right(CStr(str), Len(str) - 4)

    End Function
    Public Function uStrOR(ByVal str As Object, ByVal fldname As Object) As String

        uStrOR = ""
        If Len(Trim(str)) > 0 Then uStrOR = "  OR " & fldname & " LIKE '" & Replace(str, "'", "''") & "%'"

    End Function

    ''' <summary>
    ''' Key is a character code. The result is True for #, single quote, [ and _; any other code
    ''' leaves the default False.
    ''' </summary>
    Public Function isInvalidChr(ByVal Key As Integer) As Boolean

        Select Case Chr(Key)
            Case "#", "'", "[", "_"
                isInvalidChr = True
        End Select

    End Function

    ''' <summary>
    ''' Applies one visibility value to every control passed; uEnableControls below does the same
    ''' for Enabled.
    ''' </summary>
    Public Sub uVisibleControls(ByVal tVisible As Boolean, ByVal ParamArray Ctrls() As Control)

        Dim Ctrl As Control

        For Each Ctrl In Ctrls
            Ctrl.Visible = tVisible
        Next

    End Sub
    Public Sub uEnableControls(ByVal tEnable As Boolean, ByVal ParamArray Ctrls() As Control)

        Dim Ctrl As Control

        For Each Ctrl In Ctrls
            Ctrl.Enabled = tEnable
        Next

    End Sub
    ''' <summary>
    ''' Produces SQL text for a value that may be missing. DBNull, Nothing or an empty string all
    ''' give the unquoted word Null, ready to drop into a statement. Otherwise N passes the value as
    ''' is, S quotes it with strSQL and D quotes it with sqlDate. Any other type code returns
    ''' Nothing. For example, A'b with S gives 'A''b'.
    ''' </summary>
    Public Function uEmptyToNull(ByVal value As Object, Optional ByVal returnDataType As String = "N") As Object
        ' If value is empty return null else return value in returnDataType form
        Dim tmpValue As Object = Nothing
        If IsDBNull(value) Then
            tmpValue = "Null"
        ElseIf IsNothing(value) Then
            tmpValue = "Null"
        ElseIf value.ToString = "" Then
            tmpValue = "Null"
        Else
            Select Case returnDataType
                Case "N"
                    tmpValue = value
                Case "S"
                    tmpValue = strSQL(value)
                Case "D"
                    tmpValue = sqlDate(value)
            End Select
        End If
        uEmptyToNull = tmpValue
    End Function

    ''' <summary>
    ''' Formats a date as two-digit day, abbreviated month name and four-digit year separated by
    ''' slashes. The text is wrapped in single quotes unless isDateIdentifier is False. The month
    ''' abbreviation follows the current culture.
    ''' </summary>
    Public Function sqlDate(ByVal varDate As Object, Optional ByVal isDateIdentifier As Boolean = True) As String
        If isDateIdentifier Then
            Return "'" & Format(varDate, "dd/MMM/yyyy") & "'"
        Else
            Return Format(varDate, "dd/MMM/yyyy")
        End If
    End Function

    ''' <summary>
    ''' Opens HKEY_CURRENT_USER\Software, then its sKey subkey, and reads the value named sKeyName
    ''' directly from that subkey. If sKey is missing, the literal text nothing is returned.
    ''' </summary>
    Private Function GetRegistryValue(sKey As String, sKeyName As String) As String
        Dim regCU As Microsoft.Win32.RegistryKey
        Dim taskKey As Microsoft.Win32.RegistryKey
        Dim strValue As String
        regCU = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
        taskKey = regCU.OpenSubKey(sKey)
        If Not IsNothing(taskKey) Then
            taskKey.OpenSubKey(sKeyName)
            If Not taskKey Is Nothing Then
                strValue = taskKey.GetValue(sKeyName)
                taskKey.Close()
            End If
            Return strValue
        Else
            Return "nothing"
        End If
    End Function
    ''' <summary>
    ''' sysPwd and sysActivationPwd both return the same registry value through GetRegistryValue.
    ''' </summary>
    Public Function sysPwd() As String
        Dim apppwd As String = GetRegistryValue("WIN32DRIVER", "WIN32DRIVER")
        Return apppwd
    End Function

    Public Function ActivationsmsCheck() As Boolean
        ActivationsmsCheck = True

    End Function

    ''' <summary>
    ''' Returns the physical address, as hex digits without separators, of the first Ethernet
    ''' interface that reports one; other interface types are skipped. With no match the function
    ''' ends without a result and returns Nothing. An exception is shown in a message box and also
    ''' yields Nothing.
    ''' </summary>
    Public Function getMacAddress()

        Try
            Dim dr As String = ""

            For Each au As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces().ToList()
                dr = au.GetPhysicalAddress().ToString()

                If (au.NetworkInterfaceType = System.Net.NetworkInformation.NetworkInterfaceType.Ethernet AndAlso dr <> "") Then
                    getMacAddress = dr
                    Exit Function
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Reads values under Software\WIN32SECURITY\SECURITYINFO of the current user into an array.
    ''' Element i holds the data of the i-th name from GetValueNames. If either key is missing, the
    ''' function returns Nothing.
    ''' </summary>
    Public Function GetRegistryValues() As Array
        Dim dt As New DataTable
        Dim regCU As Microsoft.Win32.RegistryKey
        Dim regCUSub As Microsoft.Win32.RegistryKey
        Dim valuename() As String
        Dim Arrpath() As String
        Dim len As Integer
        regCU = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
        regCUSub = regCU.OpenSubKey("WIN32SECURITY")
        If Not IsNothing(regCUSub) Then
            Dim regcUSubss As Microsoft.Win32.RegistryKey
            regcUSubss = regCUSub.OpenSubKey("SECURITYINFO")
            If Not regcUSubss Is Nothing Then
                valuename = regcUSubss.GetValueNames()
                ' len is the last index, one less than the number of value names.
                len = valuename.Count - 1
                If len > 0 Then
                    ReDim Arrpath(len)
                    Dim k = len
                    For i = 0 To k
                        Arrpath(i) = regcUSubss.GetValue(valuename(i))
                    Next
                End If
                regcUSubss.Close()
                Return Arrpath
            End If
        Else
            Return Arrpath
        End If
    End Function
    Public Function sysActivationPwd() As String
        Dim apppwd As String = getRegistryValue("WIN32DRIVER", "WIN32DRIVER")

        Return apppwd
    End Function

    Public Function isEmailValid(ByVal strEmail As String) As String
        ' Purpose: Given the strEmail function will retrun True if email is valid or will returns False
        Dim strPattern As String = "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        Dim i As New System.Text.RegularExpressions.Regex(strPattern)
        Dim arrEmail() As String = strEmail.Split(",")
        Dim cnt As Integer = arrEmail.Length
        Dim str As String = String.Empty
        For k = 0 To cnt - 1
            If Trim(arrEmail(k)).Length > 0 Then
                If i.IsMatch(Trim(arrEmail(k))) Then
                    str = String.Empty
                Else
                    If k = 0 Then str = "Invalid Email" Else str = "Invalid Email-" & (k + 1)
                    Return str
                End If
            End If
        Next
        Return str
    End Function
    ''' <summary>
    ''' Call from a form's KeyDown handler to make Enter act like Tab. Focus moves forward through
    ''' tab stops, into nested containers and wraps around. A multiline TextBox is left alone so
    ''' that Enter still starts a new line there.
    ''' </summary>
    Public Sub nextControlOnKeyDown(e As System.Windows.Forms.KeyEventArgs, frmObj As Form)
        If e.KeyCode = Keys.Enter Then
            If TypeOf frmObj.ActiveControl Is TextBox Then
                If Not CType(frmObj.ActiveControl, TextBox).Multiline Then
                    frmObj.SelectNextControl(frmObj.ActiveControl, True, True, True, True)
                End If
            Else
                frmObj.SelectNextControl(frmObj.ActiveControl, True, True, True, True)
            End If
        End If
    End Sub
    Public Function specialchar(str As String) As String
    End Function
    ''' <summary>
    ''' Interprets an activation reply. Codes -1 to -5 each show their own error, and any other
    ''' numeric value above zero passes. Zero, other negatives and non-numeric text show Invalid
    ''' System. For example, 12 returns True and -7 returns False.
    ''' </summary>
    Public Function resultActivationCheck(ByVal strResult As String) As Boolean

        Select Case strResult
            Case "-1"
                Call uMsgE("Invalid Key")
                Return False
            Case "-2"
                Call uMsgE("Inactive Client")
                Return False
            Case "-3"
                Call uMsgE("Inactive Key")
                Return False
            Case "-4"
                Call uMsgE("Key Expired")
                Return False
            Case "-5"
                Call uMsgE("Invalid System")
                Return False
            Case Else
                If IsNumeric(strResult) Then
                    If Val(strResult) > 0 Then
                        Return True
                    Else
                        Call uMsgE("Invalid System")
                        Return False
                    End If
                Else
                    Call uMsgE("Invalid System")
                    Return False
                End If
        End Select

    End Function
    ''' <summary>
    ''' Single-address check. The pattern is lowercase-only with no IgnoreCase option, so any
    ''' uppercase letter fails. The address is trimmed first and must end with 2 to 4 lowercase
    ''' letters.
    ''' </summary>
    Public Function checkValidEmail(ByVal strEmail As String) As Boolean
        Dim strPattern As String = "^[_a-z0-9-]+(.[a-z0-9-]+)@[a-z0-9-]+(.[a-z0-9-]+)*(.[a-z]{2,4})$"
        Dim i As New System.Text.RegularExpressions.Regex(strPattern)
        If i.IsMatch(Trim(strEmail)) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads the SValue stored for this application, form and setting on conVal, inside sqlTran
    ''' when one is given. A NULL SValue raises error -9999 naming the setting. When no row matches,
    ''' ExecuteScalar gives Nothing, which is not DBNull, so Nothing is returned. The query runs a
    ''' second time to fetch the returned value.
    ''' </summary>
    Public Function getFormSettings(ByVal formName As String, ByVal settingsName As String, ByVal conVal As OleDbConnection, Optional ByVal sqlTran As OleDbTransaction = Nothing)
        Dim strQry As String
        Strqry = "SELECT SValue FROM SystemSettings WHERE APPName = " & strSQL("RALLEREL") & " AND FormName = " & strSQL(formName) & " AND Settings = " & _
          strSQL(settingsName)
        Dim cmd As New OleDbCommand(strQry, conVal, sqlTran)
        If IsDBNull(cmd.ExecuteScalar) = False Then
            getFormSettings = cmd.ExecuteScalar
            Return getFormSettings
        Else
            Err.Raise(-9999, , settingsName & "not found contact Software vendor", MsgBoxStyle.Critical)
            cmd.Dispose()
        End If
    End Function


    ''' <summary>
    ''' Inserts or updates one setting: a SELECT 1 on the same three keys decides which. No row
    ''' gives Nothing and leads to an INSERT; a found row gives 1 and leads to an UPDATE. All four
    ''' values are quoted with strSQL, and both statements run on conVal within sqlTran when given.
    ''' </summary>
    Public Sub SaveFormSettings(ByVal formName As String, ByVal SettingsName As String, ByVal value As String, ByVal conVal As OleDbConnection, Optional ByVal sqlTran As OleDbTransaction = Nothing)
        Dim strQry As String
        strQry = "SELECT 1 FROM SystemSettings WHERE APPName = " & strSQL("RALLEREL") & " AND FormName = " & strSQL(formName) & " AND Settings = " & strSQL(SettingsName)
        Dim cmd As New OleDbCommand(strQry, conVal, sqlTran)
        If IsDBNull(cmd.ExecuteScalar) = True Or cmd.ExecuteScalar = Nothing Then
            strQry = "INSERT INTO SystemSettings (APPName, FormName, Settings, SValue) VALUES (" & strCSV(strSQL("RALLEREL"), strSQL(formName), strSQL(SettingsName), strSQL(value)) & ")"
        Else
            strQry = "UPDATE SystemSettings SET SValue = " & strSQL(value) & " WHERE APPName = " & strSQL("RALLEREL") & " AND FormName = " & strSQL(formName) & " AND Settings = " & strSQL(SettingsName)
        End If
        cmd = New OleDbCommand(strQry, conVal, sqlTran)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Returns the Finalised flag of the row for this subject trial, subject and division whose
    ''' LockDate is NULL, or Nothing when there is none. It runs on the global conSchool. When that
    ''' connection has an open transaction, pass it as sqlTran: OleDb refuses commands on a
    ''' connection with a pending transaction unless they are enlisted in it.
    ''' </summary>
    Public Function getUserPowerFinal(ByVal courseSubjectTrialId As Long, ByVal courseSubjectId As Long, ByVal divisionId As Long, Optional ByVal sqlTran As OleDbTransaction = Nothing)

        Dim c As String
        c = "SELECT USAUserPowerFinal.Finalised From USAUserPowerFinal Where  USAUserPowerFinal.CourseSubjectId =" & courseSubjectId & " And USAUserPowerFinal.DivisionId =" & divisionId & " And USAUserPowerFinal.CourseSubjectTrialId =" & courseSubjectTrialId & " And LockDate IS NULL"

        Dim str As OleDbCommand
        If sqlTran Is Nothing Then
            str = New OleDbCommand(c, conSchool)
        Else
            str = New OleDbCommand(c, conSchool, sqlTran)
        End If

        getUserPowerFinal = str.ExecuteScalar
    End Function
    ''' <summary>
    ''' Marks the same unlocked row as finalised in two steps: it reads the row's FinalId, then sets
    ''' Finalised to Y by that id. Both commands use conSchool, and sqlTran when given, so the read
    ''' and the write share one transaction.
    ''' </summary>
    Public Sub updateUserPowerFinal(ByVal courseSubjectTrialId As Long, ByVal courseSubjectId As Long, ByVal divisionId As Long, Optional ByVal sqlTran As OleDbTransaction = Nothing)
        Dim c As String
        c = "SELECT USAUserPowerFinal.FinalId From USAUserPowerFinal Where  USAUserPowerFinal.CourseSubjectId =" & courseSubjectId & " And USAUserPowerFinal.DivisionId =" & divisionId & " And USAUserPowerFinal.CourseSubjectTrialId =" & courseSubjectTrialId & " And LockDate IS NULL"

        Dim str As OleDbCommand
        If sqlTran Is Nothing Then
            str = New OleDbCommand(c, conSchool)
        Else
            str = New OleDbCommand(c, conSchool, sqlTran)
        End If
        Dim finalId As Long = str.ExecuteScalar
        c = "UPDATE USAUserPowerFinal SET Finalised='Y' WHERE USAUserPowerFinal.FinalId=" & finalId
        If sqlTran Is Nothing Then
            str = New OleDbCommand(c, conSchool)
        Else
            str = New OleDbCommand(c, conSchool, sqlTran)
        End If
        str.ExecuteNonQuery()
    End Sub

    'Get CourseId
    Public Function getCourseId(ByVal cn As OleDbConnection, ByVal strConfirmCourse As String) As Long
        Dim str As String
        ' Unlike the other lookups here, the course text goes in as a parameter instead of being
        ' spliced in. OleDb binds ? markers by position, so the @ name is only a label, and a
        ' Nothing argument is sent as an empty string.
        str = "SELECT CourseID From Courses  WHERE ConfirmCourse=?"
        Dim cmd As New OleDbCommand(str, cn)
        cmd.Parameters.AddWithValue("@ConfirmCourse", If(strConfirmCourse, ""))
        ' A NULL result maps to -1; otherwise the query runs again to return the id.
        If IsDBNull(cmd.ExecuteScalar) = False Then
            getCourseId = cmd.ExecuteScalar()
        Else
            getCourseId = -1
        End If
    End Function

    'Get CoursePartId
    Public Function getCoursePartId(ByVal cn As OleDbConnection, ByVal CourseId As Long, ByVal PartId As Long) As Long
        Dim str As String
        ' The ids are Long values concatenated into the SQL. ExecuteScalar returns the
        ' CoursePartId of the first matching row, or -1 is returned when it is NULL.
        str = "SELECT CoursePartId From USACoursePart  WHERE CourseId=" & CourseId & " AND PartId =" & PartId
        Dim cmd As New OleDbCommand(str, cn)
        If IsDBNull(cmd.ExecuteScalar) = False Then
            getCoursePartId = cmd.ExecuteScalar()
        Else
            getCoursePartId = -1
        End If
    End Function

    ''' <summary>
    ''' Finds the subject inside a course part through a subquery. The subquery is compared with =,
    ''' so it must yield at most one CoursePartId for the course and part, or the query fails.
    ''' </summary>
    Public Function getCourseSubjectId(ByVal cn As OleDbConnection, ByVal CourseId As Long, ByVal partId As Long, ByVal subjectId As Long) As Long
        Dim str As String
        str = "SELECT USACourseSubject.CourseSubjectId FROM USACourseSubject" & vbCrLf & _
        "WHERE USACourseSubject.CoursePartId=(SELECT CoursePartId FROM  USACoursePart WHERE CourseId=" & CourseId & " and Partid=" & partId & ") AND (USACourseSubject.SubjectId=" & subjectId & ")"
        Dim cmd As New OleDbCommand(str, cn)
        If IsDBNull(cmd.ExecuteScalar) = False Then
            getCourseSubjectId = cmd.ExecuteScalar
        Else
            getCourseSubjectId = -1
        End If
    End Function
    ''' <summary>
    ''' Adds one more level. Course and part lead to the part, part and subject to the course
    ''' subject, and that plus assessmentId to the assessment row. Both nested subqueries sit behind
    ''' = and must return a single row.
    ''' </summary>
    Public Function getCourseSubjectAssessmentId(ByVal cn As OleDbConnection, ByVal CourseId As Long, ByVal partId As Long, ByVal subjectId As Long, ByVal assessmentId As Long) As Long
        Dim str As String
        str = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId FROM USACourseSubjectAssessment " & _
        " WHERE USACourseSubjectAssessment.CourseSubjectId= (  SELECT USACourseSubject.CourseSubjectId FROM USACourseSubject " & _
        " WHERE USACourseSubject.CoursePartId=(SELECT CoursePartId FROM  USACoursePart WHERE CourseId=" & CourseId & " and Partid=" & partId & ")  " & _
        "And (USACourseSubject.SubjectId=" & subjectId & ")) AND USACourseSubjectAssessment.AssessmentId=" & assessmentId
        Dim cmd As New OleDbCommand(str, cn)
        If IsDBNull(cmd.ExecuteScalar) = False Then
            getCourseSubjectAssessmentId = cmd.ExecuteScalar
        Else
            getCourseSubjectAssessmentId = -1
        End If
    End Function

    ''' <summary>
    ''' Compares the number in the last two characters of the decrypted menuValue with the menu
    ''' name's length minus 2 when that length is even, or minus 1 when it is odd. For SMS OPTION,
    ''' 10 characters, the decrypted value must end in 08; a 7-character name needs 06. An empty
    ''' menuValue is never available.
    ''' </summary>
    Public Function isMenuAvailable(ByVal MenuName As String, ByVal menuValue As String) As Boolean
        If menuValue = String.Empty Then
            isMenuAvailable = False
        ElseIf Len(MenuName) Mod 2 = 0 Then
            If Val(Microsoft.VisualBasic.Right(Decrypt(menuValue), 2)) = Len(MenuName) - 2 Then isMenuAvailable = True Else isMenuAvailable = False
        Else
            If Val(Microsoft.VisualBasic.Right(Decrypt(menuValue), 2)) = Len(MenuName) - 1 Then isMenuAvailable = True Else isMenuAvailable = False
        End If
    End Function
    ''' <summary>
    ''' Leaves whole numbers unchanged. Any value with a fractional part is rounded to two decimals
    ''' through formatToCurrency and converted back to Decimal: 2.347 gives 2.35 and 5 stays 5. The
    ''' test also holds for negatives with a fraction, since Int rounds down and -2.3 is greater
    ''' than -3.
    ''' </summary>
    Public Function getTwoDecimals(ByVal fig As Decimal) As Decimal
        Dim fignew As Double
        fignew = fig
        Select Case fignew
            Case Is > Int(fignew)
                getTwoDecimals = formatToCurrency(fignew)
            Case Else
                getTwoDecimals = fignew
        End Select
    End Function
    ''' <summary>
    ''' Same as getTwoDecimals with one decimal: 2.46 gives 2.5, and whole numbers pass through.
    ''' </summary>
    Public Function getOneDecimals(ByVal fig As Decimal) As Decimal
        Dim fignew As Double
        fignew = fig
        Select Case fignew
            Case Is > Int(fignew)
                getOneDecimals = FormatNumber(fignew, 1, TriState.UseDefault, TriState.UseDefault, TriState.False)
            Case Else
                getOneDecimals = fignew
        End Select
    End Function
    ''' <summary>
    ''' Sets the global gISSMSOption from the Settings table on conReg. Menu names are stored
    ''' encrypted, so the lookup key is Encrypt of the plain name. A missing row or a NULL MenuValue
    ''' leaves the option off; otherwise isMenuAvailable decides.
    ''' </summary>
    Public Sub setOptionals()
        'CHECK SMS OPTION
        Dim strsms As String
        Dim dt As New DataTable
        strsms = "SELECT Menu,MenuValue FROM Settings WHERE Menu = " & strSQL(Encrypt("SMS OPTION"))
        dt = New DataTable
        dt = getDataTable(strsms, conReg, Nothing)
        If dt.Rows.Count > 0 Then
            If isMenuAvailable("SMS OPTION", IIf(IsDBNull(dt.Rows(0)("MenuValue")) = True, "", dt.Rows(0)("MenuValue"))) = True Then
                gISSMSOption = True
            Else
                gISSMSOption = False
            End If
        Else
            gISSMSOption = False
        End If
        'check sms option
    End Sub
    ''' <summary>
    ''' Returns True when the address can be opened for reading. The Using blocks close the stream
    ''' and client even on the early return, and any failure, from name lookup to HTTP errors, gives
    ''' False.
    ''' </summary>
    Public Function checkNetConnection(strSite As String) As Boolean
        Try
            Using client = New WebClient()
                Using stream = client.OpenRead(strSite)
                    Return True
                End Using
            End Using
        Catch
            checkNetConnection = False
        End Try
    End Function
    ''' <summary>
    ''' If the fixed address cannot be reached, an error is shown and the default False is returned;
    ''' the result is True only when the address opens.
    ''' </summary>
    Public Function isNetwork() As Boolean
        If checkNetConnection("http://www.google.com") = False Then
            uMsgE("Check your internet connection.")
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reads the VERSION parameter from conReg as major.minor.revision, so it expects exactly three
    ''' numeric parts. Major is the text before the first dot, revision the text after the last dot,
    ''' and minor the text between them. It passes from 1.8.211 upward: 1.8.210 fails, 1.8.211 and
    ''' 1.9.0 pass, and 2.0.0 passes on the major alone. An empty value fails.
    ''' </summary>
    Public Function isSchoolVersionCheckPassed() As Boolean
        Dim appVersion As String = String.Empty
        appVersion = Trim(getParams("VERSION", conReg, Nothing))
        If appVersion = String.Empty Then
            Return False
        Else
            Dim major, minor, revision As Integer
            Dim s As Integer
            Dim e As Integer
            s = InStr(1, appVersion, ".")
            major = Left(appVersion, s - 1)
            e = InStrRev(appVersion, ".")
            minor = Mid(appVersion, s + 1, e - 1 - s)
            revision = Right(appVersion, Len(appVersion) - e)
            If major > 1 Or (major = 1 And minor > 8) Or (major = 1 And minor = 8 And revision >= 211) Then
                Return True
            Else
                Return False
            End If

        End If

    End Function
    Public Sub checkVersion()
        ' Any failing step is skipped silently and execution continues at the next statement.
        On Error Resume Next
        Dim str, dbversion, AppName As String
        parameterNewEntry("RALLEREL-VERSION", "1.0.0.12", "", "U", "RALLEREL", conReg)
        dbversion = getParams("RALLEREL-VERSION", conReg, Nothing)
        Dim arrvers As String() = dbversion.Split(New [Char]() {"."c})
        Dim majorDB As Integer = CInt(arrvers(0))
        Dim minorDB As Integer = CInt(arrvers(1))
        Dim revisionDB As Integer = CInt(arrvers(2))
        Dim buildDB As Integer = CInt(arrvers(3))
        Dim appVersionInfo As Version = My.Application.Info.Version
        Dim majorApp As Integer = appVersionInfo.Major
        Dim minorApp As Integer = appVersionInfo.Minor
        Dim revisionApp As Integer = appVersionInfo.Build
        Dim buildApp As Integer = appVersionInfo.Revision
        ' The app's Build and Revision go third and fourth, so str reads
        ' Major.Minor.Build.Revision, the same layout as the stored version. revisionApp therefore
        ' holds Build and buildApp holds Revision.
        str = appVersionInfo.Major & "." & appVersionInfo.Minor & "." & appVersionInfo.Build & "." & appVersionInfo.Revision
        appVersionInfo = Nothing
        Dim arrverApp As String() = str.Split(New [Char]() {"."c})
        majorApp = CInt(arrverApp(0))
        minorApp = CInt(arrverApp(1))
        revisionApp = CInt(arrverApp(2))
        buildApp = CInt(arrverApp(3))
        If majorDB > majorApp Or (majorDB = majorApp And minorDB > minorApp) Or (majorDB = majorApp And minorDB = minorApp And revisionDB > revisionApp) Then 'if database version greater than the application version
            uMsgE("You are trying to execute 'RALLEREL' (" & str & ") which is older than your current Version(" & dbversion & "). Contact Software Vendor.")
            End
        ElseIf dbversion <> str Then
            ' Lets pending window messages be processed before the notice and the patch run.
            Application.DoEvents()
            uMsgI("Version mismatch. A Patch will execute automatically.This may take long time")
            frmPatch.runPatch()
        End If
    End Sub

    ''' <summary>
    ''' Runs one web transfer chosen by service name; any other name does nothing. Each URL is http
    ''' plus the WEBSITE-HOST parameter, /AdministrativeTools/, the page, ?ORGID= and the WEBSITE-ID
    ''' parameter. Where used, uploadArgs or pdfFileName is appended as extra query text. Success is
    ''' recognised only by fixed phrases in the reply, and any exception shows one error message.
    ''' </summary>
    Public Sub toWeb(ByVal strWebService As String, Optional ByVal pdfFileName As String = "", Optional ByVal uploadArgs As String = "")
        Dim strWebsitehost As String
        Dim strWebSiteId As String
        strWebsitehost = getParams("WEBSITE-HOST", conReg, Nothing)
        strWebSiteId = getParams("WEBSITE-ID", conReg, Nothing)
        Dim strParam As String
        Dim strPhpPage As String
        Dim client As WebClient = New WebClient()
        Dim byteArray As Byte()
        client.Credentials = CredentialCache.DefaultCredentials

        Try
            If strWebService = "Mark Entry Upload" Then
                ' If the local folder does not exist, the upload is skipped without any message. (Mono's
                ' Exists checks take "\" as a separator only when it is turned into "/".)
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\markUpload".Replace("\"c, IO.Path.DirectorySeparatorChar)) Then
                    strParam = pdfFileName
                    strPhpPage = "uploadmarkentry.php"
                    ' UploadFile posts the local file at pdfFileName and returns the reply bytes.
                    ' They are decoded as ASCII before looking for the success phrase, and only
                    ' then is the upload form told.
                    Dim result As String = System.Text.Encoding.ASCII.GetString(client.UploadFile("http://" & strWebsitehost & "/AdministrativeTools/" & strPhpPage & "?ORGID=" & strWebSiteId & uploadArgs, "POST", strParam))
                    If result.Contains("upload successfully") Then
                        frmMarkEntryUpload.uploaded()
                    End If
                    client.Dispose()
                End If
            ElseIf strWebService = "Mark Entry Import" Then
                strParam = pdfFileName
                strPhpPage = "downloadmarkentry.php"

                ' Here pdfFileName is query text appended after the ORGID value, not a local file.
                ' An empty reply is not saved.
                byteArray = client.DownloadData("http://" & strWebsitehost & "/AdministrativeTools/" & strPhpPage & "?ORGID=" & strWebSiteId & pdfFileName)
                If byteArray.Length > 0 Then
                    frmMarkEntryImport.savefile(byteArray)
                End If
                client.Dispose()
            ElseIf strWebService = "Mark Entry Upload Cancel" Then
                strPhpPage = "deletemarkentry.php"
                strParam = pdfFileName
                Dim cancelClient As New System.Net.WebClient
                ' The cancel request is a plain GET on its own WebClient; a Deleted successfully
                ' reply sets CancelStatus on the upload form to 1.
                Dim result As String = cancelClient.DownloadString("http://" & strWebsitehost & "/AdministrativeTools/" & strPhpPage & "?ORGID=" & strWebSiteId & pdfFileName)
                If result.Contains("Deleted successfully") Then
                    frmMarkEntryUpload.CancelStatus = 1
                End If
                cancelClient.Dispose()
                client.Dispose()
            ElseIf strWebService = "Assessment Mark Entry Upload" Then
                ' Checks the parent folder rather than a service-specific one, and uploadArgs is
                ' not added to this URL.
                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB".Replace("\"c, IO.Path.DirectorySeparatorChar)) Then
                    strParam = pdfFileName
                    strPhpPage = "uploadRALLERELAssessmentEntry.php"
                    Dim result As String = System.Text.Encoding.ASCII.GetString(client.UploadFile("http://" & strWebsitehost & "/AdministrativeTools/" & strPhpPage & "?ORGID=" & strWebSiteId, "POST", strParam))
                    If result.Contains("File Uploaded Successfully") Then
                        frmUploadToWeb.uploaded()
                    End If
                    client.Dispose()
                End If
            End If
        Catch ex As Exception
            uMsgE("Error while uploading" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Whole numbers come back as Int(fig). For any other value the second range always matches,
    ''' and the number is cut to two decimals through formatToCurrency: 3.456 gives 3.46 and 7 gives
    ''' 7. The result is returned as text.
    ''' </summary>
    Public Function getOriginalVal(ByVal fig As Double) As String
        Select Case fig
            Case Int(fig)
                getOriginalVal = Int(fig)
            Case Int(fig) + 0.0 To Int(fig + 1)
                getOriginalVal = CDec(formatToCurrency(fig))
            Case Else
                getOriginalVal = fig
        End Select
    End Function

    ''' <summary>
    ''' Sets Checked on each button passed. With True, WinForms unchecks the other auto-check
    ''' buttons in the same container, so passing several buttons from one group leaves only the
    ''' last one checked.
    ''' </summary>
    Public Sub rbnChecked(ByVal chkValue As Boolean, ByVal ParamArray radiobuttons() As RadioButton)
        Dim radiobutton As RadioButton
        For Each radiobutton In radiobuttons
            radiobutton.Checked = chkValue
        Next

    End Sub

    ''' <summary>
    ''' User power 1 has every action without a lookup. Otherwise the action is allowed when at
    ''' least one AppObjects row with this caption is linked through UserOption to the user's power
    ''' and action id. With no such row ExecuteScalar returns Nothing and the result stays False.
    ''' </summary>
    Public Function isActionAvailable(ByVal formName As String, ByVal ActionId As gEnumAction) As Boolean
        Dim cmd As New OleDbCommand
        Dim strqry As String
        If gLoginUserPowerId = 1 Then
            isActionAvailable = True
            Exit Function
        End If

        strqry = " SELECT 1 FROM AppObjects INNER JOIN  UserOption ON AppObjects.ObjectId = UserOption.ObjectId " & _
                 " WHERE ObjectCaption =" & strSQL(formName) & " AND  UserOption.UserPowerId =" & gLoginUserPowerId & _
                 " AND UserOption.ActionId = " & ActionId & " AND AppName = " & strSQL("RALLEREL")

        cmd = New OleDbCommand(strqry, conreg)

        If cmd.ExecuteScalar <> Nothing Then
            isActionAvailable = True
            strqry = cmd.ExecuteScalar
        End If
    End Function

    ''' <summary>
    ''' Same lookup as the overload without tranObj, with the command enlisted in tranObj. OleDb
    ''' requires this while that connection has a pending transaction.
    ''' </summary>
    Public Function getCourseId(ByVal cn As OleDbConnection, ByVal strConfirmCourse As String, ByVal tranObj As OleDbTransaction) As Long
        Dim str As String
        str = "SELECT CourseID From Courses  WHERE ConfirmCourse=?"
        Dim cmd As New OleDbCommand(str, cn, tranObj)
        cmd.Parameters.AddWithValue("@ConfirmCourse", If(strConfirmCourse, ""))
        If IsDBNull(cmd.ExecuteScalar) = False Then
            getCourseId = cmd.ExecuteScalar()
        Else
            getCourseId = -1
        End If
    End Function

    'Get CoursePartId
    Public Function getCoursePartId(ByVal cn As OleDbConnection, ByVal CourseId As Long, ByVal PartId As Long, ByVal tranObj As OleDbTransaction) As Long
        Dim str As String
        str = "SELECT CoursePartId From USACoursePart  WHERE CourseId=" & CourseId & " AND PartId =" & PartId
        Dim cmd As New OleDbCommand(str, cn, tranObj)
        If IsDBNull(cmd.ExecuteScalar) = False Then
            getCoursePartId = cmd.ExecuteScalar()
        Else
            getCoursePartId = -1
        End If
    End Function

    ''' <summary>
    ''' Transaction-enlisted form of getCourseSubjectId; the single-row rule for its subquery
    ''' applies here too.
    ''' </summary>
    Public Function getCourseSubjectId(ByVal cn As OleDbConnection, ByVal CourseId As Long, ByVal partId As Long, ByVal subjectId As Long, ByVal tranObj As OleDbTransaction) As Long
        Dim str As String
        str = "SELECT USACourseSubject.CourseSubjectId FROM USACourseSubject" & vbCrLf & _
        "WHERE USACourseSubject.CoursePartId=(SELECT CoursePartId FROM  USACoursePart WHERE CourseId=" & CourseId & " and Partid=" & partId & ") AND (USACourseSubject.SubjectId=" & subjectId & ")"
        Dim cmd As New OleDbCommand(str, cn, tranObj)
        If IsDBNull(cmd.ExecuteScalar) = False Then
            getCourseSubjectId = cmd.ExecuteScalar
        Else
            getCourseSubjectId = -1
        End If
    End Function
    Public Function getCourseSubjectAssessmentId(ByVal cn As OleDbConnection, ByVal CourseId As Long, ByVal partId As Long, ByVal subjectId As Long, ByVal assessmentId As Long, ByVal tranObj As OleDbTransaction) As Long
        Dim str As String
        str = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId FROM USACourseSubjectAssessment " & _
        " WHERE USACourseSubjectAssessment.CourseSubjectId= (  SELECT USACourseSubject.CourseSubjectId FROM USACourseSubject " & _
        " WHERE USACourseSubject.CoursePartId=(SELECT CoursePartId FROM  USACoursePart WHERE CourseId=" & CourseId & " and Partid=" & partId & ")  " & _
        "And (USACourseSubject.SubjectId=" & subjectId & ")) AND USACourseSubjectAssessment.AssessmentId=" & assessmentId
        Dim cmd As New OleDbCommand(str, cn, tranObj)
        If IsDBNull(cmd.ExecuteScalar) = False Then
            getCourseSubjectAssessmentId = cmd.ExecuteScalar
        Else
            getCourseSubjectAssessmentId = -1
        End If
    End Function
    ''' <summary>
    ''' Returns True when at least one trial mark entry exists for any subject in any part of the
    ''' course. It uses the module-level strQry and cmd, replacing whatever they held, and enlists
    ''' in tranObj when one is given.
    ''' </summary>
    Public Function isPatchExistTrialMarkEntry(ByVal CourseId As Long, ByVal cn As OleDbConnection, Optional ByVal tranObj As OleDbTransaction = Nothing) As Boolean
        strQry = "SELECT DISTINCT 1 FROM ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) " & _
            " INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
            " INNER JOIN USATrialMarkEntry ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId " & _
            " WHERE (((USACoursePart.CourseId)=" & CourseId & "));"
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(strQry, cn)
        Else
            cmd = New OleDbCommand(strQry, cn, tranObj)
        End If

        ' Or evaluates both sides, so the query runs twice; a missing row gives Nothing, and
        ' Nothing and DBNull both count as no entry.
        If IsDBNull(cmd.ExecuteScalar) = True Or cmd.ExecuteScalar = Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Stores status under a fixed parameter key on conReg; showFailedMessage passes its status
    ''' texts as they stand.
    ''' </summary>
    Public Sub UpdateParams(ByVal status As String)
        setParams("RALLEREL_ESS_ONLINE_ISAUTHENTICATEDUSER", status, conReg, Nothing)
    End Sub
    ''' <summary>
    ''' Stops the login form's session timer; startTimer starts it again.
    ''' </summary>
    Public Sub stopTimer()
        frmUserLogin.Timer1.Enabled = False
        frmUserLogin.Timer1.Stop()
    End Sub
    ''' <summary>
    ''' Handles a failed online reply. Text is parsed as a JSON object only if it contains both
    ''' description and content; the description, content and statusCode entries are read and empty
    ''' ones treated as missing. A 403 status with Unauthorized content records one status and stops
    ''' the session timer. Unless the login form is already open, its password is then cleared and
    ''' the form shown modally. If any entry is missing, another status is recorded, the timer
    ''' restarts and the first available of description, content or raw reply is shown. Other text
    ''' is shown whole.
    ''' </summary>
    Public Sub showFailedMessage(ByVal onlineResponse As String)
        Dim description As String = ""
        Dim contentValue As String = ""
        If onlineResponse.Contains("description") And onlineResponse.Contains("content") Then
            Dim dValues As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(onlineResponse)
            description = dValues("description")
            contentValue = dValues("content")
            Dim statusCode As String = dValues("statusCode")
            If contentValue = "" Then
                contentValue = Nothing
            End If
            If description = "" Then
                description = Nothing
            End If
            If statusCode = "" Then
                statusCode = Nothing
            End If
            Dim action As String
            ' strAction must be read here, before startTimer clears it; D marks a download, and
            ' anything else is reported as an upload.
            If strAction = "D" Then
                action = "Downlod"
            Else
                action = "Upload"
            End If
            If statusCode IsNot Nothing And contentValue IsNot Nothing And description IsNot Nothing Then
                If statusCode.Contains("403") And contentValue.Contains("Unauthorized") Then
                    UpdateParams("Ž‰†…~")
                    stopTimer()
                    uMsgE(action & " failed." & vbCrLf & description)
                    ' OfType looks through the currently open forms, so a login window that is
                    ' already showing is not opened again as a dialog.
                    If Not Application.OpenForms.OfType(Of frmUserLogin).Any Then
                        frmUserLogin.txtPassword.Text = ""
                        frmUserLogin.ShowDialog()
                        frmUserLogin.BringToFront()
                        Exit Sub
                    End If

                End If
            Else
                UpdateParams("z†‰‰|z‹")

                startTimer()
                If description IsNot Nothing Then
                    uMsgE(action & " failed." & vbCrLf & description)
                ElseIf contentValue IsNot Nothing Then
                    uMsgE(action & " failed." & vbCrLf & contentValue)
                Else
                    uMsgE(action & " failed." & vbCrLf & onlineResponse)
                End If
            End If
        Else
            uMsgE("Upload failed " & vbCrLf & onlineResponse)
        End If
    End Sub
    ''' <summary>
    ''' Clears the login form's strFormName and the global strAction. The timer is started only if
    ''' it is not already running, so an active countdown is not reset. The interval of 36,000,000
    ''' ms is 10 hours.
    ''' </summary>
    Public Sub startTimer()
        frmUserLogin.strFormName = ""
        strAction = ""
        If frmUserLogin.Timer1.Enabled = False Then
            frmUserLogin.Timer1.Interval = 36000000
            frmUserLogin.Timer1.Enabled = True
            frmUserLogin.Timer1.Start()
        End If
    End Sub
End Module
