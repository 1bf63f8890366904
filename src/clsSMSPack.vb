Imports System.Data.OleDb
Imports System.Net

Public Class clsSMSPack
    ''' <summary>
    ''' Loaded by activeProvider from the active SMSPackUserDetails row; setPwd holds the value
    ''' Decrypt returns and, depending on the provider, is sent as the password, token or API key in
    ''' the request URL.
    ''' </summary>
    Public setuserName As String
    Public setPwd As String
    Public setProviderId As String
    Public setSenderId As String
    Public setProviderShort As String
    Public setReturnString As String
    Public includeCode As String

    ''' <summary>
    ''' Filled from reply text by implicit conversion; text that does not convert raises an
    ''' exception, which the Catch in showSMSBalance turns into False.
    ''' </summary>
    Public smsBal As Long
    Public smsLmt As Long
    Public segSMSLen As Long
    Public oneSMSLen As Long
    Dim clsProviderURL As New clsprovidersmsURL
    Public activeStatus As Boolean
    ''' <summary>
    ''' Compared against setProviderId, which is text, so each comparison first converts that text
    ''' to a number. Each member selects its own site, URL format and success test below. TXTU, or
    ''' any unlisted id, matches no branch: activeProvider has no site to open and returns False,
    ''' and sendSMSGeneral and smsResult return False.
    ''' </summary>
    Public Enum gEnumProviderId As Integer
        LM1 = 1
        MOB = 5
        LM3 = 7
        LM4 = 8
        LM5 = 9
        TXTU = 10
        LM6 = 11
    End Enum

    ''' <summary>
    ''' Must run before the send and balance methods, which read the fields it sets. It reads the
    ''' active pack and picks the provider's site. It then requires both checkNetConnection and a
    ''' real WebClient open of that site to succeed. It returns False, after a uMsgE or uMsgI
    ''' message, when there is no active row, the check fails, or any step throws.
    ''' </summary>
    Public Function activeProvider() As Boolean
        Try
            Dim strSQL As String
            Dim Command As New OleDbCommand()
            Dim adapter As New OleDbDataAdapter()
            Dim ds As New DataSet
            Dim strSMSURL As String

            strSQL = "SELECT SMSProviderId, SMSLoginUserName, SMSLoginPassword, SenderID From SMSPackUserDetails WHERE SMSPackUserDetails.IsActive=True"
            Command = New OleDbCommand(strSQL, conReg)
            adapter = New OleDbDataAdapter(Command)
            adapter.Fill(ds)


            ' If several packs are active, only the first returned row is used.
            If ds.Tables(0).Rows.Count > 0 Then
                setuserName = ds.Tables(0).Rows(0).Item("SMSLoginUserName")
                setPwd = Decrypt(ds.Tables(0).Rows(0).Item("SMSLoginPassword"))
                setSenderId = ds.Tables(0).Rows(0).Item("SenderID")
                setProviderId = ds.Tables(0).Rows(0).Item("SMSProviderId")


                If setProviderId = gEnumProviderId.LM1 Then
                    strSMSURL = "https://www.businesssms.co.in"
                ElseIf setProviderId = gEnumProviderId.MOB Then
                    strSMSURL = "http://user.gjsms.net"
                ElseIf setProviderId = gEnumProviderId.LM3 Then
                    strSMSURL = "http://www.full2ads.com"
                ElseIf setProviderId = gEnumProviderId.LM4 Then
                    strSMSURL = "http://alerts.gjinfotech.net"
                ElseIf setProviderId = gEnumProviderId.LM5 Then
                    strSMSURL = "http://lm5.gjinfotech.net"
                ElseIf setProviderId = gEnumProviderId.LM6 Then
                    strSMSURL = "http://lm6.gjinfotech.net"
                End If

                If checkNetConnection(strSMSURL) = False Then
                    uMsgE("Check your SMS Provider Site")
                    activeProvider = False
                Else
                    activeProvider = True
                    Using client = New WebClient()
                        ' Opening the site is the actual reachability test: OpenRead throws on
                        ' failure, sending control to the Catch, and Using closes the stream
                        ' before True is returned.
                        Using stream = client.OpenRead(strSMSURL)
                            activeProvider = True
                            Exit Function
                        End Using
                    End Using
                End If
            Else
                uMsgI("No. Default SMS Pack Found.")
                activeProvider = False
            End If
            Exit Function
        Catch ex As Exception
            uMsgE(ex.Message)
            activeProvider = False
        End Try
    End Function
    ''' <summary>
    ''' Has no declared type, so it returns Object. It refreshes the fields through activeProvider,
    ''' queries the provider's balance URL and stores the parsed figure in smsBal. It returns True
    ''' after that, and False when a reply lacks its expected marker or any step throws. It returns
    ''' Nothing when the network or provider check fails or a credential is Nothing, since no branch
    ''' then assigns a result.
    ''' </summary>
    Public Function showSMSBalance()
        Try
            If isNetwork() = True Then
                If activeProvider() = True Then
                    If IsNothing(setuserName) = False And IsNothing(setPwd) = False Then
                        Dim strSendSMS As String
                        If setProviderId = gEnumProviderId.LM1 Then '1 = LM1
                            strSendSMS = "https://www.businesssms.co.in/sms.aspx?ID=" & setuserName & "&pwd=" & Uri.EscapeDataString(setPwd)
                            If strSendSMS <> "" Then
                                Dim client As WebClient = New WebClient()
                                Dim result As String = client.DownloadString(strSendSMS)
                                ' Marker tests ignore case and need the marker after the first
                                ' character. The balance is the text before "Expires", or else the
                                ' text from three characters after "is", skipping the word and one
                                ' space: "Balance is 250" gives 250.
                                If InStr(1, Trim(result), "Expires", CompareMethod.Text) > 1 Then
                                    smsBal = Left(Trim(result), InStr(1, Trim(result), "Expires", CompareMethod.Text) - 1)
                                ElseIf InStr(1, Trim(result), "is", CompareMethod.Text) > 1 Then
                                    smsBal = Mid(Trim(result), InStr(1, Trim(result), "is", CompareMethod.Text) + 3)
                                Else
                                    Return False
                                End If
                            End If
                        ElseIf setProviderId = gEnumProviderId.MOB Then
                            strSendSMS = "http://user.gjsms.net/api/v1/" & setPwd & "/balance.json"

                            If strSendSMS <> "" Then
                                Dim client As WebClient = New WebClient()
                                Dim result As String = client.DownloadString(strSendSMS)
                                ' The reply must mention credits before getMOBbalance cuts out the
                                ' TRANS route figure.
                                If InStr(1, Trim(result), "credits", CompareMethod.Text) > 1 Then
                                    smsBal = getMOBbalance(Trim(result))
                                Else
                                    Return False
                                End If
                            End If
                        ElseIf setProviderId = gEnumProviderId.LM3 Then
                            strSendSMS = "http://www.full2ads.com/app/miscapi/" & setPwd & "/getBalance/true/"
                            If strSendSMS <> "" Then
                                Dim client As WebClient = New WebClient()
                                Dim result As String = client.DownloadString(strSendSMS)
                                ' Needs BALANCE after the first character; getLM3balance does the
                                ' extraction.
                                If InStr(1, Trim(result), "BALANCE", CompareMethod.Text) > 1 Then
                                    smsBal = getLM3balance(Trim(result))
                                Else
                                    Return False
                                End If
                            End If
                        ElseIf setProviderId = gEnumProviderId.LM4 Then
                            strSendSMS = "http://alerts.gjinfotech.net/api/v4/?method=account.credits&api_key=" & Uri.EscapeDataString(setPwd)
                            If strSendSMS <> "" Then
                                Dim client As WebClient = New WebClient()
                                Dim result As String = client.DownloadString(strSendSMS)
                                ' Requires the "data":{"credits" key pair before getLM4balance
                                ' strips it out.
                                If InStr(1, Trim(result), Chr(34) & "data" & Chr(34) & ":{" & Chr(34) & "credits" & Chr(34), CompareMethod.Text) > 1 Then
                                    smsBal = getLM4balance(Trim(result))
                                Else
                                    Return False
                                End If
                            End If
                        ElseIf setProviderId = gEnumProviderId.LM5 Then
                            strSendSMS = "http://lm5.gjinfotech.net/api/api.php?ver=1&mode=1&action=get_balance&route=2&login_name=" & setuserName & "&api_password=" & Uri.EscapeDataString(setPwd)
                            If strSendSMS <> "" Then
                                Dim client As WebClient = New WebClient()
                                Dim result As String = client.DownloadString(strSendSMS)
                                ' LM5 and LM6 replies are used whole with no marker test; a reply
                                ' that is not a number fails the conversion and the Catch returns
                                ' False.
                                smsBal = result
                            End If
                        ElseIf setProviderId = gEnumProviderId.LM6 Then
                            strSendSMS = "http://LM6.GJINFOTECH.NET/creditsleft/" & setuserName & "/" & setPwd & "/T"
                            If strSendSMS <> "" Then
                                Dim client As WebClient = New WebClient()
                                Dim result As String = client.DownloadString(strSendSMS)
                                smsBal = result
                            End If
                        End If
                        showSMSBalance = True
                    End If
                End If
            End If
        Catch ex As Exception
            showSMSBalance = False
        End Try
    End Function

    ''' <summary>
    ''' Extracts the credits figure that follows the TRANS route entry. The start offset 26 is the
    ''' length of the pattern "route":"TRANS","credits": so Mid begins just after it, and the length
    ''' runs to the first ,"sent": in the reply. Example: {"route":"TRANS","credits":120,"sent":5}
    ''' puts the pattern at 2 and ,"sent": at 31, giving Mid(response, 28, 3) = 120. If that
    ''' ,"sent": comes earlier in the reply, the length goes negative and Mid throws, which the
    ''' caller catches.
    ''' </summary>
    Private Function getMOBbalance(response As String) As String
        Dim bIndex As Integer
        Dim eIndex As String
        Dim str As String
        Dim strSearch2 As String
        strSearch2 = Chr(34) & "route" & Chr(34) & ":" & Chr(34) & "TRANS" & Chr(34) & "," & Chr(34) & "credits" & Chr(34) & ":"
        bIndex = InStr(1, response, strSearch2)
        strSearch2 = "," & Chr(34) & "sent" & Chr(34) & ":"
        eIndex = InStr(1, response, strSearch2)
        getMOBbalance = Mid(response, bIndex + 26, eIndex - bIndex - 26)
    End Function
    ''' <summary>
    ''' Takes the reply from the "BALANCE":" key to its end, then strips the key, every }] pair and
    ''' all double quotes: [{"BALANCE":"350"}] becomes 350. The key search here is case-sensitive;
    ''' with no match the result is empty text, which fails the Long conversion in the caller.
    ''' </summary>
    Private Function getLM3balance(response As String) As String
        Dim bIndex As Integer
        Dim eIndex As String
        Dim str As String
        Dim strSearch2 As String
        strSearch2 = Chr(34) & "BALANCE" & Chr(34) & ":" & Chr(34)
        bIndex = InStr(1, response, strSearch2)
        If bIndex > 0 Then
            str = Mid(response, bIndex)
            str = Replace(str, Chr(34) & "BALANCE" & Chr(34) & ":" & Chr(34), "")
            str = Replace(str, Chr(125) & Chr(93), "")
            str = Replace(str, Chr(34), "")
        Else
            str = ""
        End If
        getLM3balance = str
    End Function
    ''' <summary>
    ''' Same approach for the nested credits value, stripping }} instead:
    ''' {"status":"OK","data":{"credits":"75"}} becomes 75. Any text after the closing braces is
    ''' kept, so this relies on the value ending the reply.
    ''' </summary>
    Private Function getLM4balance(response As String) As String
        Dim bIndex As Integer
        Dim eIndex As String
        Dim str As String
        Dim strSearch2 As String
        strSearch2 = Chr(34) & "data" & Chr(34) & ":{" & Chr(34) & "credits" & Chr(34) & ":" & Chr(34)
        bIndex = InStr(1, response, strSearch2)

        If bIndex > 0 Then
            str = Mid(response, bIndex)
            str = Replace(str, strSearch2, "")
            str = Replace(str, Chr(125) & Chr(125), "")
            str = Replace(str, Chr(34), "")
        Else
            str = ""
        End If
        getLM4balance = str
    End Function

    Private Function dateConvert(schDate As DateTime) As String
        Dim dateSchd As DateTime
        If setProviderId = gEnumProviderId.LM1 Then '1 = LM1
            dateSchd = DateTime.Parse(schDate)
            dateConvert = dateSchd.ToString("dd/MM/yyyy hh:mm tt")
        ElseIf setProviderId = gEnumProviderId.MOB Then
            dateSchd = DateTime.Parse(schDate)
            dateConvert = dateSchd.ToString("yyyy-MM-dd hh:mm:ss")
        ElseIf setProviderId = gEnumProviderId.LM3 Then
            dateSchd = DateTime.Parse(schDate)
            dateConvert = dateSchd.ToString("yyyy-MM-dd H:mm")
        Else
            dateConvert = schDate.ToString()
        End If
    End Function

    ''' <summary>
    ''' Success is judged by searching the trimmed reply, ignoring case, for a provider-specific
    ''' marker: "Submitted" for LM1, a "status":"Success" pair for MOB, "SMS-SHOOT-ID" for LM3,
    ''' "status":"OK" for LM4 and ":91" for LM5. LM6 needs the whole reply to be numeric. The test
    ''' follows setProviderId, not which send method ran, so each send method needs its own provider
    ''' active; other ids give the default False.
    ''' </summary>
    Private Function smsResult(result As String) As Boolean
        If setProviderId = gEnumProviderId.LM1 Then '1 = LM1
            If InStr(1, Trim(result), "Submitted", CompareMethod.Text) > 0 Then
                smsResult = True
            Else
                smsResult = False
            End If
        ElseIf setProviderId = gEnumProviderId.MOB Then
            If InStr(1, Trim(result), Chr(34) & "status" & Chr(34) & ":" & Chr(34) & "Success", CompareMethod.Text) > 0 Then
                smsResult = True
            Else
                smsResult = False
            End If
        ElseIf setProviderId = gEnumProviderId.LM3 Then
            If InStr(1, Trim(result), "SMS-SHOOT-ID", CompareMethod.Text) > 0 Then
                smsResult = True
            Else
                smsResult = False
            End If
        ElseIf setProviderId = gEnumProviderId.LM4 Then
            If InStr(1, Trim(result), Chr(34) & "status" & Chr(34) & ":" & Chr(34) & "OK" & Chr(34), CompareMethod.Text) > 0 Then
                smsResult = True
            Else
                smsResult = False
            End If
        ElseIf setProviderId = gEnumProviderId.LM5 Then
            If InStr(1, Trim(result), ":91", CompareMethod.Text) > 0 Then
                smsResult = True
            Else
                smsResult = False
            End If
        ElseIf setProviderId = gEnumProviderId.LM6 Then
            If IsNumeric(result) = True Then
                smsResult = True
            Else
                smsResult = False
            End If
        End If
    End Function
    'SEND Modules API
    Public Function sendMOBSMS(strPhoneNos As String, strMsg As String) As Boolean
        ' Each send method builds one GET request, escaping the message with
        ' replaceSpecialCharater and the token and numbers with Uri.EscapeDataString. None has a
        ' Catch, so a network or HTTP error from DownloadString reaches the caller as an
        ' exception.
        Dim result As String
        strMsg = replaceSpecialCharater(strMsg)
        Dim strSendSMS As String = "http://user.gjsms.net/api/v1/sms/single.json?token=" & Uri.EscapeDataString(Trim(setPwd)) & "&msisdn=" & Uri.EscapeDataString(strPhoneNos) & "&text=" & strMsg & "&sender_id=" & setSenderId & "&route=TRANS"
        Dim client As WebClient = New WebClient()
        result = client.DownloadString(strSendSMS)
        sendMOBSMS = smsResult(result)
    End Function
    Public Function sendLM1SMS(strPhoneNos As String, strMsg As String) As Boolean
        Dim result As String
        strMsg = replaceSpecialCharater(strMsg)
        Dim strSendSMS As String = "https://www.businesssms.co.in/sms.aspx?ID=" & setuserName & "&Pwd=" & Uri.EscapeDataString(setPwd) & "&PhNo=" & Uri.EscapeDataString(strPhoneNos) & "&Text=" & strMsg
        Dim client As WebClient = New WebClient()
        result = client.DownloadString(strSendSMS)
        sendLM1SMS = smsResult(result)
    End Function
    Public Function sendLM3SMS(strPhoneNos As String, strMsg As String) As Boolean
        Dim result As String
        strMsg = replaceSpecialCharater(strMsg)
        ' For this provider the user name field is sent as the route id and setPwd as the key.
        Dim strSendSMS As String = "http://www.full2ads.com/app/smsapi/index.php?key=" & Uri.EscapeDataString(Trim(setPwd)) & "&campaign=0&routeid=" & Trim(setuserName) & "&type=text&contacts=" & Uri.EscapeDataString(strPhoneNos) & "&senderid=" & setSenderId & "&msg=" & strMsg
        Dim client As WebClient = New WebClient()
        result = client.DownloadString(strSendSMS)
        sendLM3SMS = smsResult(result)
    End Function
    Public Function sendLM4SMS(strPhoneNos As String, strMsg As String) As Boolean
        Dim result As String
        strMsg = replaceSpecialCharater(strMsg)
        Dim strSendSMS As String = "http://alerts.gjinfotech.net/api/v4/?method=sms&api_key=" & Uri.EscapeDataString(Trim(setPwd)) & "&to=" & Uri.EscapeDataString(strPhoneNos) & "&sender=" & setSenderId & "&message=" & strMsg
        Dim client As WebClient = New WebClient()
        result = client.DownloadString(strSendSMS)
        sendLM4SMS = smsResult(result)
    End Function
    Public Function sendLM5SMS(strPhoneNos As String, strMsg As String) As Boolean
        Dim result As String
        strMsg = replaceSpecialCharater(strMsg)
        Dim strSendSMS As String = "http://lm5.gjinfotech.net/api/api.php?ver=1&mode=1&action=push_sms&type=1&route=2&login_name=" & setuserName & "&api_password=" & Uri.EscapeDataString(Trim(setPwd)) & "&message=" & strMsg & "&number=" & Uri.EscapeDataString(strPhoneNos) & "&sender=" & setSenderId
        Dim client As WebClient = New WebClient()
        result = client.DownloadString(strSendSMS)
        sendLM5SMS = smsResult(result)
    End Function
    Public Function sendLM6SMS(strPhoneNos As String, strMsg As String) As Boolean
        Dim result As String
        ' Unlike the others, the message here is encoded with Uri.EscapeDataString rather than
        ' replaceSpecialCharater, so spaces and every reserved character are percent-encoded as
        ' well.
        Dim strSendSMS As String = "http://lm6.gjinfotech.net/sendsms?uname=" & setuserName & "&pwd=" & Uri.EscapeDataString(Trim(setPwd)) & "&senderid=" & setSenderId & "&to=" & Uri.EscapeDataString(strPhoneNos) & "&msg=" & Uri.EscapeDataString(strMsg) & "&route=T"
        Dim client As WebClient = New WebClient()
        result = client.DownloadString(strSendSMS)
        sendLM6SMS = smsResult(result)
    End Function
    ''' <summary>
    ''' Dispatches on setProviderId to the matching send method, so activeProvider must already have
    ''' loaded the fields; an unlisted id returns the default False.
    ''' </summary>
    Public Function sendSMSGeneral(strPhoneNo As String, strMsg As String, Optional ScheduledTime As String = "") As Boolean
        If setProviderId = gEnumProviderId.LM1 Then
            sendSMSGeneral = sendLM1SMS(strPhoneNo, strMsg)
        ElseIf setProviderId = gEnumProviderId.MOB Then
            sendSMSGeneral = sendMOBSMS(strPhoneNo, strMsg)
        ElseIf setProviderId = gEnumProviderId.LM3 Then
            sendSMSGeneral = sendLM3SMS(strPhoneNo, strMsg)
        ElseIf setProviderId = gEnumProviderId.LM4 Then
            sendSMSGeneral = sendLM4SMS(strPhoneNo, strMsg)
        ElseIf setProviderId = gEnumProviderId.LM5 Then
            sendSMSGeneral = sendLM5SMS(strPhoneNo, strMsg)
        ElseIf setProviderId = gEnumProviderId.LM6 Then
            sendSMSGeneral = sendLM6SMS(strPhoneNo, strMsg)
        End If
    End Function
    ''' <summary>
    ''' Percent-encodes a fixed set of punctuation for the query string, leaving spaces and other
    ''' characters unchanged. % is replaced first so the escapes added later are not encoded again.
    ''' CRLF is replaced before a lone LF so a Windows line break becomes one %0a rather than
    ''' leaving a CR in front of it. Example: "50% off &amp; more" becomes "50%25 off %26 more".
    ''' </summary>
    Public Function replaceSpecialCharater(msg As String) As String
        replaceSpecialCharater = msg
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(37), "%25")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(34), "%22")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(38), "%26")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(43), "%2B")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(35), "%23")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(42), "%2A")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(33), "%21")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(44), "%2C")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(92), "%5C")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(36), "%24")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(47), "%2F")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(58), "%3A")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(59), "%3B")
        replaceSpecialCharater = Replace(replaceSpecialCharater, Chr(64), "%40")
        replaceSpecialCharater = Replace(replaceSpecialCharater, vbCrLf, "%0a")
        replaceSpecialCharater = Replace(replaceSpecialCharater, vbLf, "%0a")
    End Function
    ''' <summary>
    ''' Tries a public home page over http and, if that throws, over https; it returns True as soon
    ''' as either opens, otherwise it shows a uMsgI message and returns False.
    ''' </summary>
    Public Function CheckInternetConnection() As Boolean
        Try
            Dim strPublicIP As String = "http://www.google.com"
            Using client = New WebClient()
                Using stream = client.OpenRead(strPublicIP)
                    CheckInternetConnection = True
                    Exit Function
                End Using
            End Using
        Catch
            Try
                Dim strPublicIP As String = "https://www.google.com"
                Using client = New WebClient()
                    Using stream = client.OpenRead(strPublicIP)
                        CheckInternetConnection = True
                        ' Exit Try leaves this inner Try, which is the last statement of the outer
                        ' Catch, so the function returns the True just set.
                        Exit Try
                    End Using
                End Using

            Catch ex As Exception
                uMsgI("No Internet access")
                CheckInternetConnection = False
            End Try
        End Try
    End Function
End Class
