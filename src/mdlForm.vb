' Form helpers that set a window title from the entry mode and position forms. changeMode calls
' showCaption with "E" or "A" and returns the edit flag so the caller can keep it. The positioning
' subs centre a form either on the primary screen or within MainMenu.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math


Module mdlForm

    '-----------------------------------------Form Mode
    Public Function showCaption(ByVal aCaption As String, ByVal sMode As String) As String
        ' "A" appends " [New]" and "E" appends " [Edit]"; any other mode leaves the caption
        ' unchanged, e.g. "Item" with "E" gives "Item [Edit]".
        Select Case sMode
            Case "A"
                aCaption = aCaption & " [New]"
            Case "E"
                aCaption = aCaption & " [Edit]"
            Case Else
                aCaption = aCaption
        End Select
        showCaption = aCaption
    End Function

    Public Function changeMode(ByVal frmOb As Form, ByVal caption As String, ByVal toEdit As Boolean) As Boolean
        If toEdit = True Then
            frmOb.Text = showCaption(caption, "E")
        Else
            frmOb.Text = showCaption(caption, "A")
        End If
        changeMode = toEdit

    End Function

    Sub posToScreen(ByVal frm As Form)
        ' Centring uses the full primary screen bounds, e.g. a 400-pixel-high form on a 1080-pixel
        ' screen gets Top 340.
        frm.Top = CInt((Screen.PrimaryScreen.Bounds.Height / 2) - (frm.Height / 2))
        frm.Left = CInt((Screen.PrimaryScreen.Bounds.Width / 2) - (frm.Width / 2))
    End Sub


    '-------------------------------------Move Form position to Tool Box
    Sub Pos(ByVal frm As Form)
        ' The form is centred within MainMenu's size, with 90 taken off MainMenu's height before
        ' halving for the vertical position.
        frm.Left = CInt((MainMenu.Width / 2) - (frm.Width / 2))
        frm.Top = CInt(((MainMenu.Height - 90) / 2) - (frm.Height / 2))
    End Sub

    Sub showTitleIcon(frm As Form)
        ' The icon comes from the project resource GJ.
        frm.Icon = My.Resources.GJ
    End Sub

End Module
