' Wraps MsgBox with fixed icons and titles: errors and notices show an OK box, confirmations ask
' Yes or No, and the chosen button's value is returned.
Partial Module mdlMsgBox
    Public Sub uMsgE(ByVal text As Object)

        MsgBox(text, vbCritical, "Alert")

    End Sub

    Public Sub uMsgI(ByVal text As Object)

        MsgBox(text, vbInformation, "Notice")

    End Sub

    Public Function uMsgCus(ByVal text As Object, ByVal options As Long, ByVal tTitle As Object) As Long

        uMsgCus = MsgBox(text, options, tTitle)

    End Function

    Public Function uMsgC(ByVal text As Object) As Long

        uMsgC = MsgBox(text, vbQuestion + vbYesNo, "Confirmation")

    End Function

End Module
