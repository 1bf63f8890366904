Imports VB = Microsoft.VisualBasic

Partial Module mdlMsgBox
    ''' <summary>
    ''' Returns True only on Yes. DefaultButton2 makes No the default, so pressing Enter keeps the
    ''' record.
    ''' </summary>
    Public Function uMsgBoxDelete(ByVal Formcaption As String, ByVal DeleteName As String) As Boolean
        If MsgBox("Are you sure you want to delete " & DeleteName & "?", VB.MsgBoxStyle.Question + vbYesNo + VB.MsgBoxStyle.DefaultButton2, "Confirm " & Formcaption & " Delete") = VB.MsgBoxResult.Yes Then
            uMsgBoxDelete = True
        Else
            uMsgBoxDelete = False
        End If
    End Function

    ''' <summary>
    ''' No is the default here too, as in uMsgBoxDelete. Only the message wording differs; the
    ''' caption is the same.
    ''' </summary>
    Public Function uMsgBoxDeleteALL(ByVal Formcaption As String, ByVal DeleteName As String) As Boolean
        If MsgBox("Are you sure you want to DELETE ALL " & DeleteName & "?", VB.MsgBoxStyle.Question + vbYesNo + VB.MsgBoxStyle.DefaultButton2, "Confirm " & Formcaption & " Delete") = VB.MsgBoxResult.Yes Then
            uMsgBoxDeleteALL = True
        Else
            uMsgBoxDeleteALL = False
        End If
    End Function

    ''' <summary>
    ''' The name is shown in quotes, and No is again the default button.
    ''' </summary>
    Public Function uMsgBoxCancel(ByVal Formcaption As String, ByVal CancelName As String) As Boolean
        If MsgBox("Are you sure you want to Cancel '" & CancelName & "'?", VB.MsgBoxStyle.Question + vbYesNo + VB.MsgBoxStyle.DefaultButton2, "Confirm " & Formcaption & " Cancel ") = VB.MsgBoxResult.Yes Then
            uMsgBoxCancel = True
        Else
            uMsgBoxCancel = False
        End If
    End Function

    ' uMsgI and uMsgE stand in mdlMsgBox.vb too: one copy is built (that one).
    '    Public Sub uMsgI(ByVal msg As String)
    '        VB.MsgBox(msg, MsgBoxStyle.Information)
    '    End Sub

    '    Public Sub uMsgE(ByVal msg As String)
    '        VB.MsgBox(msg, MsgBoxStyle.Exclamation)
    '    End Sub

    Public Sub uMsgD(Optional ByVal msgReason As String = "in 'New' Mode")
        ' With no argument the message reads "Deletion is not possible in 'New' Mode".
        uMsgE("Deletion is not possible " & msgReason)
    End Sub

    Public Sub uMsgExists(ByVal item As String)
        uMsgE(item & " already exists")
    End Sub

    ''' <summary>
    ''' msg must not be Nothing, because StartsWith is called on it first. Both prefix checks report
    ''' the object as in use. A message containing the host text checked here is shown as a
    ''' connection problem, and any other text is shown unchanged.
    ''' </summary>
    Public Sub errorTrap(ByVal msg As String, Optional ByVal ObjectType As String = "Item")
        If msg.StartsWith("The DELETE statement") Then
            uMsgE(ObjectType & " already in use")
        ElseIf msg.StartsWith("The record cannot be deleted or changed") Then
            uMsgE(ObjectType & " already in use")
        ElseIf msg.Contains("appvendor.example") Then
            uMsgE("Check your Internet connection")
        Else
            uMsgE(msg)
        End If
    End Sub

    Public Sub uMsgInvalidDateRange()
        uMsgE("Invalid Date Range")
    End Sub

    Public Sub uMsgC(ByVal msg As String)
        ' Shows the message with the Critical icon.
        VB.MsgBox(msg, MsgBoxStyle.Critical)
    End Sub
End Module
