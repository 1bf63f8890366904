' Hides, disables and re-shows entries of the Menu1 strip, naming each entry by a slash-separated
' path of Tag values, one segment per menu level. hideMenuItem handles paths of one to three
' segments with a fixed nested search, while showMenuItem walks a path of any depth level by
' level. hideAllMenuItem hides four top-level menus.
Imports eSSOnline.Commons

Imports Utility

Partial Public Class MainMenu
    Inherits System.Windows.Forms.Form

    Private Sub hideMenuItem(strMenuItem As String)
        ' The segment count picks the menu depth, so "A/B/C" gives three segments and a search
        ' three levels down.
        Dim arrayMenu As Array = strMenuItem.Split("/")
        Select Case arrayMenu.Length
            Case 1
                'parent menu
                For Each ctlMenu As ToolStripMenuItem In Menu1.Items
                    If ctlMenu.Tag = strMenuItem Then
                        ctlMenu.Enabled = False
                        ctlMenu.Visible = False
                        Exit For
                    End If
                Next
            Case 2
                'child menu
                For Each ctlMenu As ToolStripMenuItem In Menu1.Items
                    If ctlMenu.Tag = arrayMenu(0) Then
                        For Each ctlMenuItem As Object In ctlMenu.DropDownItems
                            ' Separators are skipped so only real entries are compared against the
                            ' second segment.
                            If ctlMenuItem.GetType IsNot GetType(ToolStripSeparator) Then
                                If ctlMenuItem.Tag = arrayMenu(1) Then
                                    ctlMenuItem.Enabled = False
                                    ctlMenuItem.Visible = False
                                    Exit For
                                End If
                            End If
                        Next
                        Exit For
                    End If
                Next
            Case 3
                'sub child menu
                For Each ctlMenu As ToolStripMenuItem In Menu1.Items
                    If ctlMenu.Tag = arrayMenu(0) Then
                        For Each ctlMenuItem As Object In ctlMenu.DropDownItems
                            If ctlMenuItem.GetType IsNot GetType(ToolStripSeparator) Then
                                If ctlMenuItem.Tag = arrayMenu(1) Then
                                    ' There is no Exit For in this loop, so every sub item whose
                                    ' Tag equals the third segment is hidden, not just the first.
                                    For Each ctlMenuSubItem As Object In ctlMenuItem.DropDownItems
                                        If ctlMenuSubItem.Tag <> Nothing Then
                                            If ctlMenuSubItem.Tag = arrayMenu(2) Then
                                                ctlMenuSubItem.Enabled = False
                                                ctlMenuSubItem.Visible = False
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            ' Paths of four or more segments land here and change nothing.
            Case Else

        End Select
    End Sub

    Private Sub showMenuItem(strMenuItem As String)
        'show item
        Dim mItem As ToolStripItem = Nothing
        Dim items As ToolStripItemCollection = Menu1.Items
        ' Each segment searches only the collection found for the previous segment, and a segment
        ' with no match ends the walk with mItem Nothing, so nothing is shown.
        For Each strTag As String In strMenuItem.Split("/")
            mItem = Nothing
            If items Is Nothing Then Exit For
            For Each ctlItem As ToolStripItem In items
                If Not TypeOf ctlItem Is ToolStripSeparator AndAlso ctlItem.Tag IsNot Nothing AndAlso ctlItem.Tag.ToString() = strTag Then
                    mItem = ctlItem
                    Exit For
                End If
            Next
            If mItem Is Nothing Then Exit For
            ' A found item that is not a ToolStripMenuItem has no drop-down, so any further
            ' segment finds nothing.
            items = If(TypeOf mItem Is ToolStripMenuItem, DirectCast(mItem, ToolStripMenuItem).DropDownItems, Nothing)
        Next
        ' Only the last item on the path is enabled and shown, and parents that are hidden stay
        ' hidden.
        If Not mItem Is Nothing Then
            mItem.Enabled = True
            mItem.Visible = True
        End If
    End Sub

    Private Sub hideAllMenuItem()
        ' Only the top-level entries change here, and their drop-down items keep their own Enabled
        ' and Visible flags.
        Call hideMenuItem("MNUENTRIES")
        Call hideMenuItem("MNUREPORTS")
        Call hideMenuItem("MNUMASTERS")
        Call hideMenuItem("MNUSETTINGS")
    End Sub

End Class
