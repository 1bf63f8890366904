' Escapes backslashes, forward slashes and double quotes so a string can sit inside a JSON string
' literal.
Partial Public Class frmUploadToWeb
    Inherits System.Windows.Forms.Form

    Private Function replaceJson(strInput As String) As String
        If Not strInput Is Nothing Then
            If strInput.Contains("\") Then
                ' Backslashes are escaped first; otherwise the escapes added below would be
                ' doubled too, turning "a/b" into "a\\/b".
                strInput = Replace(strInput, "\", "\\")
            End If
            If strInput.Contains("/") Then
                strInput = Replace(strInput, "/", "\/")
            End If
            If strInput.Contains("""") Then
                strInput = Replace(strInput, """", "\""")
            End If
        End If
        ' Nothing input comes back as Nothing.
        Return strInput
    End Function

End Class
