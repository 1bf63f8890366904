' Builds HTTP request URLs for an SMS provider from key rows stored in the database. createUrl
' assembles the sending URL and createBalUrl assembles the balance-check URL. Both run the same
' join with opposite filters on key names starting with BAL, so each key belongs to exactly one of
' the two URLs. Each method concatenates segments in KeyID order, which means the base-URL key
' must sort first for the result to form a valid address.
Imports System.Data.OleDb
Public Class clsprovidersmsURL

    Public Function createUrl(ByVal providerId As Long, Optional ByVal strSchActive As Boolean = False) As String
        Dim dta As New OleDbDataAdapter()
        Dim dts As DataSet = New DataSet()
        Dim strsql As String
        Dim cmds As OleDbCommand
        Dim providerURL As String
        Dim pwd As String
        ' OleDb binds the ? marker by position, so the "@ProviderID" name added below is only a
        ' label.
        strsql = " select  sk.KeyID,KeyName, KeyValue,spud .SMSLoginUserName ,spud .SMSLoginPassword ,spud .SenderID   from  ProviderSMSUrlKeys as psuk  inner join SMSPackUserDetails as spud on psuk.ProviderID =spud.SMSProviderId  inner join dbo.SMSKeys as sk on sk.KeyID=psuk.KeyID where ProviderID = ? and spud .IsActive  ='A' and psuk .isActive ='A'  and sk.KeyName  not like 'BAL%'  order by psuk.KeyId "
        cmds = New OleDbCommand(strsql, conSchool)
        cmds.Parameters.AddWithValue("@ProviderID", providerId)
        dta = New OleDbDataAdapter(cmds)
        dta.Fill(dts)
        ' With no matching rows the loop never runs and the function returns Nothing rather than
        ' an empty string.
        If (dts.Tables(0).Rows.Count) > 0 Then
            ' The password is read once from the first row and percent-escaped later, so
            ' characters such as & or = cannot split the query string.
            pwd = Decrypt(specialchar(dts.Tables(0).Rows(0)("SMSLoginPassword")))
            For i As Integer = 0 To dts.Tables(0).Rows.Count - 1
                If dts.Tables(0).Rows(i)("KeyName") = "SMSURL" Then
                    providerURL = providerURL & dts.Tables(0).Rows(i)("KeyValue")
                ElseIf dts.Tables(0).Rows(i)("KeyName") = "SMSLoginUserName" Then
                    ' No leading "&" is added here because this segment directly follows the base
                    ' text. For example, base "X?", key "u" and login "abc" give "X?u=abc".
                    providerURL = providerURL & dts.Tables(0).Rows(i)("KeyValue") & "=" & dts.Tables(0).Rows(i)("SMSLoginUserName")
                ElseIf dts.Tables(0).Rows(i)("KeyName") = "SMSLoginPassword" Then
                    providerURL = providerURL & "&" & dts.Tables(0).Rows(i)("KeyValue") & "=" & Uri.EscapeDataString(pwd)
                ElseIf dts.Tables(0).Rows(i)("KeyName") = "SMSSenderId" Then
                    providerURL = providerURL & "&" & dts.Tables(0).Rows(i)("KeyValue") & "=" & dts.Tables(0).Rows(i)("SenderID")
                ElseIf dts.Tables(0).Rows(i)("KeyName") = "SMSReciepient" Then
                    ' The literal text strphoneto is written into the URL, as are strmsg and
                    ' strscheduledate below.
                    providerURL = providerURL & "&" & dts.Tables(0).Rows(i)("KeyValue") & "=" & "strphoneto"
                ElseIf dts.Tables(0).Rows(i)("KeyName") = "SMSMessageContent" Then
                    providerURL = providerURL & "&" & dts.Tables(0).Rows(i)("KeyValue") & "=" & "strmsg"
                ElseIf dts.Tables(0).Rows(i)("KeyName") = "SMSScheduleDate" And strSchActive = True Then
                    providerURL = providerURL & "&" & dts.Tables(0).Rows(i)("KeyValue") & "=" & "strscheduledate"

                End If

            Next
        End If

        Return providerURL
    End Function
    Public Function createBalUrl(ByVal providerId As Long) As String
        Dim dta As New OleDbDataAdapter()
        Dim dts As DataSet = New DataSet()
        Dim strsql As String
        Dim cmds As OleDbCommand
        Dim providerURL As String
        Dim pwd As String
        ' Only keys whose names begin with BAL are selected, which are exactly the ones the
        ' sending query excludes.
        strsql = " select  sk.KeyID,KeyName, KeyValue,spud .SMSLoginUserName ,spud .SMSLoginPassword ,spud .SenderID   from  ProviderSMSUrlKeys as psuk  inner join SMSPackUserDetails as spud on psuk.ProviderID =spud.SMSProviderId  inner join dbo.SMSKeys as sk on sk.KeyID=psuk.KeyID where ProviderID = ? and spud .IsActive  ='A' and psuk .isActive ='A'  and sk.KeyName   like 'BAL%'  order by psuk.KeyId "
        cmds = New OleDbCommand(strsql, conSchool)
        cmds.Parameters.AddWithValue("@ProviderID", providerId)
        dta = New OleDbDataAdapter(cmds)
        dta.Fill(dts)
        If (dts.Tables(0).Rows.Count) > 0 Then
            pwd = Decrypt(specialchar(dts.Tables(0).Rows(0)("SMSLoginPassword")))
            For i As Integer = 0 To dts.Tables(0).Rows.Count - 1
                If dts.Tables(0).Rows(i)("KeyName") = "BalUrl" Then
                    providerURL = providerURL & dts.Tables(0).Rows(i)("KeyValue")
                ElseIf dts.Tables(0).Rows(i)("KeyName") = "BalUserName" Then
                    ' As in createUrl, the user-name pair follows the base text without a
                    ' separator. For example, "B?" plus key "u" and login "abc" gives "B?u=abc".
                    providerURL = providerURL & dts.Tables(0).Rows(i)("KeyValue") & "=" & dts.Tables(0).Rows(i)("SMSLoginUserName")
                ElseIf dts.Tables(0).Rows(i)("KeyName") = "BalPassword" Then
                    providerURL = providerURL & "&" & dts.Tables(0).Rows(i)("KeyValue") & "=" & Uri.EscapeDataString(pwd)

                End If

            Next
        End If

        Return providerURL
    End Function
End Class
