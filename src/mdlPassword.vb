Module mdlPassword
    Public Function Encrypt(ByVal password As String) As String
        Dim i As Integer
        Dim code As Integer
        Dim output As String = ""
        'For encrypting, we are adding 55 to the ASC code of password to get the ASC code
        'of encrypted character.
        For i = 1 To Len(Trim(password))
            code = Asc(Mid(password, i, 1))
            output = output & Chr(code + 55)
        Next i
        Encrypt = output
    End Function

    Public Function Decrypt(ByVal password As String) As String
        Dim i As Integer
        Dim code As Integer
        Dim output As String = ""
        For i = 1 To Len(Trim(password))
            code = Asc(Mid(password, i, 1))
            output = output & Chr(code - 55)
        Next i
        Decrypt = output
    End Function
End Module
