' Manages which application objects a user power group may use by adding and removing UserOption
' rows, each pairing a UserPowerID, an ObjectId and an ActionId. After loading, the user picks an
' application, a group and a level. The Menu level shows a tree of menu bars, menus and submenus
' the group has no row for, beside a tree of what it holds. The Window level lists windows under
' the group's granted objects, beside a tree of granted windows and their actions. Every button
' runs validButtons first, then a level-specific routine that writes through mdlDatabase on conReg
' and rebuilds the view with fillMenulevel or fillPagelevel. The AfterCheck handlers keep tree
' ticks consistent, which the save and delete routines rely on when they start from ticked root
' nodes.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class frmUserPower
    ''' <summary>
    ''' Shared by fillApplication, isWindowLevelExist and isExisting; each replaces it with a new
    ''' command before use, so nothing carries over between calls.
    ''' </summary>
    Dim cmd As New OleDbCommand
    ''' <summary>
    ''' Replaced in fillApplication; fillPagelevel and fillMenulevel declare their own local da,
    ''' which hides this field inside those methods.
    ''' </summary>
    Dim da As New OleDbDataAdapter

#Region "   << INITIALIZE >>   "
    ''' <summary>
    ''' Called once from frmUserPower_Load; any exception raised by the fills below is caught and
    ''' reported there.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshform()
    End Sub
    Private Sub initForm()
        mdlForm.showTitleIcon(Me)
    End Sub
    ''' <summary>
    ''' Fills the four combos from conReg and then hides the working controls, so the form opens
    ''' with nothing shown until a level is chosen in cboLevel_SelectedIndexChanged.
    ''' </summary>
    Private Sub refreshform()
        Call fillApplication()
        Call fillUserPower()
        Call fillLevel()
        Call fillAction()
        Call refreshItems()
    End Sub
    ''' <summary>
    ''' tvAllowStructure keeps its nodes here but is hidden; the next fillMenulevel or fillPagelevel
    ''' clears and rebuilds it.
    ''' </summary>
    Private Sub refreshItems()
        chklistAvoided.Items.Clear()
        tvAvoidStructure.Nodes.Clear()
        tvAvoidStructure.Nodes.Clear()

        ' cboActions is only used at the Window level, so it is hidden separately from the
        ' controls passed to uVisibleControls below.
        cboActions.Visible = False

        Call mdlGeneral.uVisibleControls(False, tvAllowStructure, tvAvoidStructure, chklistAvoided)
    End Sub
#End Region

#Region "   << FILL >>   "
    ''' <summary>
    ''' Items are added directly rather than bound, so later queries read cboApplication.Text to
    ''' filter AppObjects by application.
    ''' </summary>
    Private Sub fillApplication()
        cboApplication.DataSource = Nothing
        cboApplication.Items.Clear()

        Dim dt As New DataTable
        Dim strQuery As String

        ' Only the RALLEREL application is offered.
        strQuery = "SELECT DISTINCT AppName FROM AppObjects WHERE AppName=" & strSQL("RALLEREL") & " ORDER BY AppName"

        cmd = New OleDbCommand(strQuery, conReg)
        da = New OleDbDataAdapter(cmd)
        ' A data adapter's Fill opens conReg itself when it is closed and returns it to its
        ' previous state afterwards.
        da.Fill(dt)
        For i As Integer = 0 To dt.Rows.Count - 1
            cboApplication.Items.Add(dt.Rows(i).Item("AppName"))
        Next
        ' If the query returns no rows the combo is empty and setting SelectedIndex to 0 throws,
        ' which frmUserPower_Load catches and reports.
        cboApplication.SelectedIndex = 0
    End Sub
    Private Sub fillUserPower()
        cboUserGroup.DataSource = Nothing
        cboUserGroup.Items.Clear()
        ' The table argument carries its own WHERE clause, so UserPowerID 1 never appears in the
        ' group list.
        mdlCombo.ucboFillBySort("UserPowerID", "Description", "UserPower where UserPowerID <> " & 1, cboUserGroup, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Binds a three-entry dictionary, so SelectedValue is the Key string; the rest of the form
    ''' compares it with -99999 and the eUserLevel members through implicit conversion.
    ''' </summary>
    Private Sub fillLevel()
        cboLevel.DataSource = Nothing
        cboLevel.Items.Clear()
        Dim dctItem As New Dictionary(Of String, String)
        ' The integer -99999 is converted to a string key and serves as the placeholder paired
        ' with the --SELECT-- text, which validButtons and cboLevel_SelectedIndexChanged reject.
        dctItem.Add(-99999, "--SELECT--")
        dctItem.Add("1", "Menu")
        dctItem.Add("2", "Window")

        cboLevel.DataSource = New BindingSource(dctItem, Nothing)
        cboLevel.DisplayMember = "Value"
        cboLevel.ValueMember = "Key"
        Dim StrKey As String = CType(cboLevel.SelectedItem, KeyValuePair(Of String, String)).Key
        Dim StrValue As String = CType(cboLevel.SelectedItem, KeyValuePair(Of String, String)).Value
        ' Resetting to the placeholder forces the user to choose Menu or Window again after any
        ' change of application or group.
        cboLevel.SelectedIndex = 0
    End Sub
    Private Sub fillAction()
        cboActions.DataSource = Nothing
        cboActions.Items.Clear()
        ' The ActionId picked here becomes UserOption.ActionId for Window-level saves and is the
        ' filter used by deleteAllPage_Level.
        mdlCombo.ucboFillBySort("ActionId", "ActionName", "UserAction", cboActions, conReg, False, False, False, False, False, "2", "Asc", "ActionName", Nothing)
    End Sub
#End Region

#Region "   << IS VALID >>   "
    ''' <summary>
    ''' Guard shared by level changes and every button: it shows a message and returns False when
    ''' the group combo holds -99999, the value treated as no group chosen.
    ''' </summary>
    Private Function isValidLevel() As Boolean
        If cboUserGroup.SelectedValue = -99999 Then
            mdlMsgBox.uMsgE("Select User Group")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Blocks menu-level deletes while Window-level grants still sit under the objects being
    ''' removed. It collects ObjectIds from tvAllowStructure into a comma list, then asks whether
    ''' the group holds any ObjectType 3 object whose ParentId is in that list. With windowFlag 3,
    ''' the default used by Delete All, every node is collected; any other value collects only
    ''' ticked nodes. Bar ids are never collected: a menu without children contributes its own id,
    ''' and a menu with children contributes its submenus' ids.
    ''' </summary>
    Private Function isWindowLevelExist(Optional ByVal windowFlag As Integer = 3) As Boolean
        Dim strQuery As String
        Dim strData As String = String.Empty

        Dim tnwindow As New TreeNode
        Dim tnads As New TreeNode
        Dim tnlevel3 As New TreeNode
        Dim cntTotal As Integer = 0
        Dim blnExist As Boolean

        strQuery = " SELECT DISTINCT UserOption.ObjectId, " & _
                    "AppObjects.ObjectCaption, " & _
                    "AppObjects.SortOrder FROM AppObjects INNER JOIN UserOption ON AppObjects.ObjectId = UserOption.ObjectId  " & _
                    "WHERE AppObjects.ObjectType = " & 3 & " AND AppObjects.AppName = " & strSQL(cboApplication.Text) & " " & _
                    "AND UserOption.UserPowerID = " & cboUserGroup.SelectedValue

        ' Example: a ticked bar has a ticked leaf menu with Tag 11, and a ticked menu 12 has
        ' ticked submenus 13 and 14. strData becomes 11,13,14, and menu 12 itself is not added.
        If windowFlag <> 3 Then
            For i As Integer = 0 To tvAllowStructure.Nodes.Count - 1
                tnwindow = New TreeNode
                tnwindow = tvAllowStructure.Nodes.Item(i)
                If tnwindow.Checked Then
                    For j As Integer = 0 To tnwindow.Nodes.Count - 1
                        tnads = New TreeNode
                        tnads = tnwindow.Nodes.Item(j)
                        If tnads.Checked Then
                            If tnads.Nodes.Count = 0 Then
                                strData &= tnads.Tag & ","
                            Else
                                For k As Integer = 0 To tnads.Nodes.Count - 1
                                    tnlevel3 = New TreeNode
                                    tnlevel3 = tnads.Nodes.Item(k)
                                    If tnlevel3.Checked Then
                                        strData &= tnlevel3.Tag & ","
                                    End If
                                Next
                                If tnads.Nodes.Count() = cntTotal Then
                                    strData &= tnads.Tag & ","
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        Else
            For i As Integer = 0 To tvAllowStructure.Nodes.Count - 1
                tnwindow = New TreeNode
                tnwindow = tvAllowStructure.Nodes.Item(i)
                For j As Integer = 0 To tnwindow.Nodes.Count - 1
                    tnads = New TreeNode
                    tnads = tnwindow.Nodes.Item(j)
                    If tnads.Nodes.Count = 0 Then
                        strData &= tnads.Tag & ","
                    Else
                        For k As Integer = 0 To tnads.Nodes.Count - 1
                            tnlevel3 = New TreeNode
                            tnlevel3 = tnads.Nodes.Item(k)
                            strData &= tnlevel3.Tag & ","
                        Next
                        If tnads.Nodes.Count() = cntTotal Then
                            strData &= tnads.Tag & ","
                        End If
                    End If
                Next
            Next
        End If
        ' TrimEnd drops the trailing comma left by the loops. When nothing was collected, the
        ' method returns False without querying, so the delete goes ahead.
        strData = strData.TrimEnd(",")
        If strData = String.Empty Then Return False
        strQuery &= " AND AppObjects.ParentId IN ( " & strData & ")"
        cmd = New OleDbCommand(strQuery, conReg)
        ' ExecuteReader, unlike a data adapter's Fill, needs conReg already open. Only HasRows is
        ' read, and the reader is closed before returning so the connection can serve the next
        ' command.
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        If dr.HasRows Then
            blnExist = True
        Else
            blnExist = False
        End If
        dr.Close()
        Return blnExist
    End Function

#End Region

#Region "   << TREE STRUCTURE >>   "
    ''' <summary>
    ''' Builds a three-level tree. Each dtp row becomes a root, and dtc rows whose ParentId equals
    ''' that root's ObjectId become its children. dtl rows matched the same way against each child
    ''' become grandchildren. Text comes from ObjectCaption and Tag from ObjectId, which the save
    ''' and delete routines read back. Rows in dtc or dtl whose parent row is absent from the level
    ''' above never appear.
    ''' </summary>
    Private Sub TreeStructure(ByVal treeName As TreeView, ByVal dtp As DataTable, ByVal dtc As DataTable, ByVal dtl As DataTable)
        treeName.Nodes.Clear()
        Dim tnParent As New TreeNode
        Dim tnChild As New TreeNode
        Dim tnLevel3 As New TreeNode

        Dim strFilter1 As String
        Dim strFilter2 As String

        For p As Integer = 0 To dtp.Rows.Count - 1
            tnParent = New TreeNode
            tnParent.Text = dtp.Rows(p).Item("ObjectCaption")
            tnParent.Tag = dtp.Rows(p).Item("ObjectId")
            treeName.Nodes.Add(tnParent)
            ' The filter is built unquoted as ParentId= followed by the id, so it assumes a
            ' numeric ObjectId; for ObjectId 10 it reads ParentId=10, and Select returns matches
            ' in the table's order, which the callers set with ORDER BY.
            strFilter1 = "ParentId=" & dtp.Rows(p).Item("ObjectId")
            Dim drFilter1() As DataRow = dtc.Select(strFilter1)

            For x As Integer = 0 To drFilter1.Count - 1
                tnChild = New TreeNode
                tnChild.Text = drFilter1(x).Item("ObjectCaption")
                tnChild.Tag = drFilter1(x).Item("ObjectId")
                tnParent.Nodes.Add(tnChild)

                strFilter2 = "ParentId=" & drFilter1(x).Item("ObjectId")
                Dim drFilter2() As DataRow = dtl.Select(strFilter2)
                For y As Integer = 0 To drFilter2.Count - 1
                    tnLevel3 = New TreeNode
                    tnLevel3.Text = drFilter2(y).Item("ObjectCaption")
                    tnLevel3.Tag = drFilter2(y).Item("ObjectId")
                    tnChild.Nodes.Add(tnLevel3)
                Next
            Next
        Next
        If treeName.Nodes.Count > 0 Then
            treeName.ExpandAll()
        End If
    End Sub
    ''' <summary>
    ''' Builds the Window-level view. dtPage lists ObjectType 3 windows with a non-empty caption
    ''' whose parent object is granted to the group, and is bound to chklistAvoided. dtAllowPage
    ''' lists windows the group already holds, each becoming a root of tvAllowStructure.
    ''' dtAllowAction supplies each granted window's actions as children, matched on ObjectId. The
    ''' first query does not exclude granted windows, so they can appear in the list too; isExisting
    ''' skips repeat pairs during saves.
    ''' </summary>
    Private Sub fillPagelevel()
        Dim da As New SqlDataAdapter
        Dim dtPage As New DataTable
        Dim dtAllowPage As New DataTable
        Dim dtAllowAction As New DataTable
        Dim strQuery As String

        strQuery = "SELECT ObjectId, ObjectCaption FROM AppObjects " & _
                   "WHERE ObjectType =" & 3 & " And AppName = " & strSQL(cboApplication.Text) & " " & _
                   "And ParentId  In (Select ObjectId FROM UserOption WHERE" & vbCrLf & _
                   "               UserPowerId =" & cboUserGroup.SelectedValue & ") AND ObjectCaption<>'' " & _
                   "ORDER BY ObjectCaption"
        dtPage = mdlDatabase.getDataTable(strQuery, conReg)

        ' DISTINCT collapses the several UserOption rows a window has when more than one action is
        ' granted, so each window becomes a single root.
        strQuery = "SELECT DISTINCT UserOption.ObjectId,ObjectCaption,SortOrder FROM AppObjects INNER JOIN " & vbCrLf & _
                             "                           UserOption ON AppObjects.ObjectId =UserOption.ObjectId  " & vbCrLf & _
                             "                           WHERE ObjectType =" & 3 & " AND AppName =" & strSQL(cboApplication.Text) & " AND UserPowerID =" & cboUserGroup.SelectedValue & " ORDER BY ObjectCaption ASC "

        dtAllowPage = mdlDatabase.getDataTable(strQuery, conReg)

        ' Returns one row per granted window and action pair; tree children are picked from it
        ' below by ObjectId.
        strQuery = "SELECT UserOption.ObjectId, UserOption.ActionId, UserAction.ActionName" & vbCrLf & _
                   "FROM UserAction INNER JOIN (AppObjects INNER JOIN UserOption ON AppObjects.ObjectId = UserOption.ObjectId) ON UserAction.ActionId = UserOption.ActionId" & vbCrLf & _
                   "WHERE (((AppObjects.ObjectType)=" & 3 & ") AND ((AppObjects.AppName)=" & strSQL(cboApplication.Text) & ") AND ((UserOption.UserPowerID)= " & cboUserGroup.SelectedValue & "))" & vbCrLf & _
                   "ORDER BY AppObjects.ObjectCaption, UserAction.ActionName"

        dtAllowAction = mdlDatabase.getDataTable(strQuery, conReg)

        ' DataSource is cleared before Items.Clear because a bound list's Items cannot be changed;
        ' with no rows, the list is left empty and unbound.
        chklistAvoided.DataSource = Nothing
        chklistAvoided.Items.Clear()
        If dtPage.Rows.Count > 0 Then
            chklistAvoided.DataSource = dtPage
            chklistAvoided.DisplayMember = "ObjectCaption"
            chklistAvoided.ValueMember = "ObjectId"
        End If

        tvAllowStructure.Nodes.Clear()
        Dim tnParent As New TreeNode
        Dim tnChild As New TreeNode
        Dim strFilter As String

        For p As Integer = 0 To dtAllowPage.Rows.Count - 1
            tnParent = New TreeNode
            tnParent.Text = dtAllowPage.Rows(p).Item("ObjectCaption")
            tnParent.Tag = dtAllowPage.Rows(p).Item("ObjectId")
            tvAllowStructure.Nodes.Add(tnParent)
            ' For window ObjectId 20 the filter ObjectId=20 yields its action rows; each child's
            ' Tag is the ActionId that deletePage_Level and deleteAllPage_Level match against.
            strFilter = "ObjectId=" & dtAllowPage.Rows(p).Item("ObjectId")
            Dim drFilter() As DataRow = dtAllowAction.Select(strFilter)
            For x As Integer = 0 To drFilter.Count - 1
                tnChild = New TreeNode
                tnChild.Text = drFilter(x).Item("ActionName")
                tnChild.Tag = drFilter(x).Item("ActionId")
                tnParent.Nodes.Add(tnChild)
            Next
        Next
        If tvAllowStructure.Nodes.Count > 0 Then
            tvAllowStructure.ExpandAll()
        End If

        ' Unticks every list item after a refresh, but only when the allow tree has nodes, so a
        ' following Save then needs a fresh selection.
        If tvAllowStructure.Nodes.Count > 0 Then
            For i As Integer = 0 To chklistAvoided.Items.Count - 1
                chklistAvoided.SetItemCheckState(i, CheckState.Unchecked)
            Next
        End If

        ' Save and Save All stay enabled at this level even with an empty list; validChkCheck
        ' stops Save when nothing is ticked.
        mdlGeneral.uEnableControls(True, btnSave, btnSaveAll)
        If tvAllowStructure.Nodes.Count <> 0 Then
            mdlGeneral.uEnableControls(True, btnDelete, btnDeleteAll)
        Else
            mdlGeneral.uEnableControls(False, btnDelete, btnDeleteAll)
        End If
    End Sub
    ''' <summary>
    ''' Builds both Menu-level trees. The avoid tree takes bars, menus and submenus with no
    ''' UserOption row for the group. The allow tree takes granted objects plus their ancestors, so
    ''' a bar appears there whenever any menu or submenu beneath it is granted, even if the bar
    ''' itself is not. An object can therefore show in both trees at once.
    ''' </summary>
    Private Sub fillMenulevel()
        Dim da As New OleDbDataAdapter
        Dim dtBar As New DataTable
        Dim dtMenu As New DataTable
        Dim dtSubMenu As New DataTable
        Dim strQuery As String
        Dim dtAllowBarMenu As DataTable
        Dim dtAllowMenu As DataTable
        Dim dtAllowSubMenu As DataTable

        ' Each of the three avoid queries excludes the group's UserOption objects. Because
        ' TreeStructure hangs children only on roots present in dtBar, a menu whose bar is already
        ' granted does not appear in the avoid tree.
        strQuery = "SELECT ObjectId,ObjectCaption FROM AppObjects WHERE ObjectType = " & gEnumObjectType.uMenuBar & " And AppName =" & strSQL(cboApplication.Text) & vbCrLf & _
                           "                           And ObjectId Not IN (SELECT ObjectId FROM UserOption WHERE UserPowerID =" & cboUserGroup.SelectedValue & ") ORDER BY SortOrder "
        dtBar = mdlDatabase.getDataTable(strQuery, conReg)

        strQuery = "SELECT ObjectId, ObjectCaption,ParentId FROM AppObjects WHERE ObjectType = " & gEnumObjectType.uMenu & " And AppName =" & strSQL(cboApplication.Text) & vbCrLf & _
                           "                           And ObjectId Not IN (SELECT ObjectId FROM UserOption WHERE UserPowerID = " & cboUserGroup.SelectedValue & ") ORDER BY ParentId,SortOrder "
        dtMenu = mdlDatabase.getDataTable(strQuery, conReg)

        strQuery = "SELECT ObjectId,ObjectCaption,ParentId FROM AppObjects WHERE ObjectType = " & gEnumObjectType.uSubMenu & " And AppName =" & strSQL(cboApplication.Text) & vbCrLf & _
                           "                           And ObjectId Not IN (SELECT ObjectId FROM UserOption WHERE UserPowerID =" & cboUserGroup.SelectedValue & ") ORDER BY ParentId,SortOrder "
        dtSubMenu = mdlDatabase.getDataTable(strQuery, conReg)

        Call TreeStructure(tvAvoidStructure, dtBar, dtMenu, dtSubMenu)

        ' Unions three routes to a bar: bars granted directly, parents of granted menus, and
        ' grandparents of granted submenus. The outer DISTINCT removes repeats when several routes
        ' reach the same bar.
        strQuery = "SELECT DISTINCT * FROM (SELECT AppObjects.ObjectId,ObjectCaption,SortOrder " & _
                    " FROM AppObjects INNER JOIN UserOption on AppObjects.ObjectId=UserOption.ObjectId " & vbCrLf & _
                       "					       WHERE UserPowerID=" & cboUserGroup.SelectedValue & " AND AppName= " & strSQL(cboApplication.Text) & " AND ObjectType= " & gEnumObjectType.uMenuBar & vbCrLf & _
                       "					       UNION ALL SELECT A1.ObjectId,A1.ObjectCaption,A1.SortOrder " & _
                        " FROM (AppObjects INNER JOIN UserOption  ON AppObjects.ObjectId=UserOption.ObjectId ) " & vbCrLf & _
                       "					       INNER JOIN AppObjects A1 ON AppObjects.ParentId=A1.ObjectId WHERE UserOption.UserPowerID=" & cboUserGroup.SelectedValue & " AND AppObjects.AppName=" & strSQL(cboApplication.Text) & vbCrLf & _
                       "					       AND AppObjects.ObjectType=" & gEnumObjectType.uMenu & " UNION ALL SELECT AppObjects.ObjectId,AppObjects.ObjectCaption,AppObjects.SortOrder" & _
                       " FROM ((UserOption " & vbCrLf & _
                       "					       INNER JOIN AppObjects A2 ON UserOption.ObjectId=A2.ObjectId) INNER JOIN AppObjects A3 ON A2.ParentId = A3.ObjectId) " & vbCrLf & _
                       "					       INNER JOIN AppObjects ON A3.ParentId = AppObjects.ObjectId WHERE A2.ObjectType=" & gEnumObjectType.uSubMenu & " AND A2.AppName=" & strSQL(cboApplication.Text) & vbCrLf & _
                       "					       AND UserOption.UserPowerID =" & cboUserGroup.SelectedValue & ")A ORDER BY SortOrder "

        dtAllowBarMenu = mdlDatabase.getDataTable(strQuery, conReg)

        ' Granted menus plus the parent menus of granted submenus, keeping ParentId so
        ' TreeStructure can hang them under their bars.
        strQuery = "SELECT DISTINCT * FROM (SELECT AppObjects.ObjectId, ObjectCaption,SortOrder,ParentId" & _
                   " FROM AppObjects INNER JOIN UserOption ON AppObjects.ObjectId = UserOption.ObjectId " & vbCrLf & _
                   "                           WHERE ObjectType = " & gEnumObjectType.uMenu & " AND AppName = " & strSQL(cboApplication.Text) & " AND UserPowerID =" & cboUserGroup.SelectedValue & vbCrLf & _
                   "                           UNION ALL SELECT DISTINCT A1.ObjectId, A1.ObjectCaption,A1.SortOrder,A1.ParentId" & _
                   " FROM (AppObjects INNER JOIN UserOption ON AppObjects.ObjectId = UserOption.ObjectId)" & vbCrLf & _
                   "                           INNER JOIN AppObjects A1 ON AppObjects.ParentId = A1.ObjectId WHERE AppObjects.ObjectType = " & gEnumObjectType.uSubMenu & vbCrLf & _
                    "                           AND AppObjects.AppName = " & strSQL(cboApplication.Text) & " AND UserOption.UserPowerID = " & cboUserGroup.SelectedValue & ")AS A ORDER BY SortOrder "

        dtAllowMenu = mdlDatabase.getDataTable(strQuery, conReg)


        ' Only directly granted submenus, which form the third level of the allow tree.
        strQuery = "SELECT UserOption.ObjectId, ObjectCaption,ParentId  FROM AppObjects " & vbCrLf & _
                   "                           INNER JOIN UserOption ON AppObjects.ObjectId = UserOption.ObjectId WHERE ObjectType = " & gEnumObjectType.uSubMenu & vbCrLf & _
                   "                           AND AppName = " & strSQL(cboApplication.Text) & " AND UserPowerID  =" & cboUserGroup.SelectedValue & " ORDER BY SortOrder "

        dtAllowSubMenu = mdlDatabase.getDataTable(strQuery, conReg)
        Call TreeStructure(tvAllowStructure, dtAllowBarMenu, dtAllowMenu, dtAllowSubMenu)
        ' Save buttons are enabled only when something is left to grant, and Delete buttons only
        ' when something is granted.
        If tvAvoidStructure.Nodes.Count <> 0 Then
            mdlGeneral.uEnableControls(True, btnSave, btnSaveAll)
        Else
            mdlGeneral.uEnableControls(False, btnSave, btnSaveAll)
        End If

        If tvAllowStructure.Nodes.Count <> 0 Then
            mdlGeneral.uEnableControls(True, btnDelete, btnDeleteAll)
        Else
            mdlGeneral.uEnableControls(False, btnDelete, btnDeleteAll)
        End If
    End Sub
#End Region

#Region "    << SAVE >>    "

    Private Function check_ListitemsSelected() As Boolean
        Dim boolItem As Boolean
        Dim itm As Integer = 0
        With chklistAvoided
            If .Items.Count <> 0 Then
                While itm <= .Items.Count - 1
                    If .Items.Item(itm) = True Then
                        boolItem = True
                        GoTo Outhere
                    End If

                    itm += 1
                End While
            End If
        End With
Outhere:
        Return boolItem

    End Function
    ''' <summary>
    ''' Returns True, after showing a message, when no root node of the tree is ticked. Checking
    ''' roots alone suffices because ticking any node also ticks its ancestors through the
    ''' AfterCheck handlers.
    ''' </summary>
    Private Function validMenuCheck(ByVal treeName As TreeView) As Boolean

        Dim chk As Boolean = True


        For ln1 As Integer = 0 To treeName.Nodes.Count - 1

            Dim ln_syllabus As New TreeNode
            If treeName.Nodes(ln1).Checked = True Then
                chk = False

                Exit For
            End If
        Next


        If chk = True Then
            mdlMsgBox.uMsgE("Select any option")
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same inverted convention as validMenuCheck: True means nothing is ticked in the window list
    ''' and the message has been shown.
    ''' </summary>
    Private Function validChkCheck() As Boolean
        If chklistAvoided.CheckedItems.Count = 0 Then

            mdlMsgBox.uMsgE("Select any option")
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns True when the selection is invalid. flag 1 checks the granting side, which is the
    ''' avoid tree or the window list. flag 2 checks tvAllowStructure for deletes. Any other flag,
    ''' such as the 3 used by Save All and Delete All, matches no inner branch and yields False, so
    ''' those buttons need no ticks.
    ''' </summary>
    Private Function validCheck(ByVal flag As Integer) As Boolean
        If cboLevel.SelectedValue = eUserLevel.uMenu Then

            If flag = 1 Then
                If validMenuCheck(tvAvoidStructure) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf flag = 2 Then
                If validMenuCheck(tvAllowStructure) Then
                    Return True
                Else
                    Return False
                End If
            End If
        ElseIf cboLevel.SelectedValue = eUserLevel.uPage Then

            If flag = 1 Then

                If validChkCheck() Then
                    Return True
                Else
                    Return False
                End If
            ElseIf flag = 2 Then
                If validMenuCheck(tvAllowStructure) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' Inverts validCheck so that True means go ahead. When isValidLevel fails, the function ends
    ''' without a Return and yields the Boolean default False, so the button handler does nothing
    ''' further.
    ''' </summary>
    Private Function validButtons(ByVal flag As Integer) As Boolean
        If isValidLevel() = True Then
            If cboLevel.SelectedValue = -99999 Then
                mdlMsgBox.uMsgE("Select Level")
                cboLevel.Focus()
                Return False
            Else
                If validCheck(flag) Then
                    Return False
                Else
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes one UserOption row through mdlDatabase.saveRecords. Menu-level grants store a null
    ''' ActionId, which the menu-level deletes match with ActionId IS NULL; Window-level grants
    ''' store the action picked in cboActions.
    ''' </summary>
    Private Sub saveDetails(ByVal objID As Integer)
        Dim hshTable As New Hashtable
        hshTable.Add("UserPowerID", cboUserGroup.SelectedValue)
        hshTable.Add("ObjectId", objID)
        If cboLevel.SelectedValue = eUserLevel.uMenu Then
            hshTable.Add("ActionId", DBNull.Value)
        Else
            hshTable.Add("ActionId", cboActions.SelectedValue)
        End If

        mdlDatabase.saveRecords("UserOption", hshTable, "", conReg, Nothing)
        hshTable.Clear()
    End Sub

    ''' <summary>
    ''' Used only before Window-level saves: returns True when the exact group, object and action
    ''' triple already exists, so the caller skips it. The values are concatenated as numbers, and
    ''' the reader needs conReg open.
    ''' </summary>
    Private Function isExisting(ByVal usrGrpId As Integer, ByVal objId As Integer, ByVal actId As Integer) As Boolean

        Dim strQuery As String = String.Empty
        Dim blnExist As Boolean
        strQuery = "SELECT 1 FROM UserOption WHERE UserPowerId =" & usrGrpId & " AND ObjectId =" & objId & " AND ActionId =" & actId

        cmd = New OleDbCommand(strQuery, conReg)

        Dim dtreader As OleDbDataReader = cmd.ExecuteReader()
        If dtreader.HasRows Then
            blnExist = True
        Else
            blnExist = False
        End If
        dtreader.Close()
        Return blnExist
    End Function


    ''' <summary>
    ''' Grants ticked objects from the avoid tree, bottom-up. A ticked menu without submenus is
    ''' saved directly. For a menu with submenus, each ticked submenu is saved, and the menu only
    ''' when all of its submenus were ticked. A ticked bar is saved only when every menu under it
    ''' was saved. Example: a bar with three menus, two of them ticked leaves, gives cntM 2 against
    ''' a count of 3, so only the two menus are stored and the bar stays in the avoid tree.
    ''' </summary>
    Private Sub saveMenu_Level()
        Dim tnBar As New TreeNode
        Dim tnMenu As New TreeNode
        Dim tnPage As New TreeNode
        Dim cntM As Integer = 0
        Dim cntP As Integer = 0
        Dim hstProperty As New Hashtable

        For iBar As Integer = 0 To tvAvoidStructure.Nodes.Count - 1
            tnBar = New TreeNode
            tnBar = tvAvoidStructure.Nodes.Item(iBar)

            'Avoided Nodes
            If tnBar.Checked = True Then
                For iMenu As Integer = 0 To tnBar.Nodes.Count - 1
                    tnMenu = New TreeNode
                    tnMenu = tnBar.Nodes.Item(iMenu)

                    If tnMenu.Checked = True Then
                        If tnMenu.Nodes.Count = 0 Then
                            saveDetails(tnMenu.Tag)
                            cntM += 1
                        Else
                            'save Submenu
                            For iPage As Integer = 0 To tnMenu.Nodes.Count - 1
                                tnPage = New TreeNode
                                tnPage = tnMenu.Nodes.Item(iPage)
                                If tnPage.Checked = True Then
                                    saveDetails(tnPage.Tag)
                                    cntP += 1

                                End If

                            Next
                            'check for page checked
                            If tnMenu.Nodes.Count = cntP Then
                                saveDetails(tnMenu.Tag)
                                cntM += 1
                            End If
                            ' Reset per menu, so one menu's submenu count cannot carry into the
                            ' next.
                            cntP = 0
                        End If
                    End If

                Next
                'Save Bar menu 
                If tnBar.Nodes.Count = cntM Then
                    ' A ticked bar with no menus also passes this test, since both counts are 0.
                    saveDetails(tnBar.Tag)
                End If
                cntM = 0
            End If
        Next
        ' Rebuilds both trees, so granted objects move from the avoid tree to the allow tree and
        ' the buttons are re-enabled or disabled.
        Call fillMenulevel()
    End Sub

    ''' <summary>
    ''' Grants the action chosen in cboActions on each ticked window, skipping pairs the group
    ''' already holds. CheckedItems entries are rows of the bound dtPage, so index 0 is its first
    ''' column, ObjectId.
    ''' </summary>
    Private Sub savePage_Level()
        Dim hstProperty As New Hashtable

        For i As Integer = 0 To chklistAvoided.CheckedItems.Count - 1
            'Check if objectid - actionid in db
            'Save else continue with an other module
            If isExisting(cboUserGroup.SelectedValue, chklistAvoided.CheckedItems.Item(i)(0), cboActions.SelectedValue) = True Then
            Else
                saveDetails(chklistAvoided.CheckedItems.Item(i)(0))
            End If
        Next

        Call fillPagelevel()
    End Sub

    ''' <summary>
    ''' Grants every node of the avoid tree at all three levels, with no tick test and no existence
    ''' check. The avoid tree holds only objects that had no UserOption row for the group when
    ''' fillMenulevel built it.
    ''' </summary>
    Private Sub saveAllMenu_Level()
        Dim tnBar As New TreeNode
        Dim tnMenu As New TreeNode
        Dim tnPage As New TreeNode
        'save bar menu

        For iMenu As Integer = 0 To tvAvoidStructure.Nodes.Count - 1
            tnBar = New TreeNode
            tnBar = tvAvoidStructure.Nodes.Item(iMenu)
            saveDetails(tnBar.Tag)

            'Save Menu
            For iSubMenu As Integer = 0 To tnBar.Nodes.Count - 1
                tnMenu = New TreeNode
                tnMenu = tnBar.Nodes.Item(iSubMenu)
                saveDetails(tnMenu.Tag)

                'Save Page(Level 3)
                For iPage As Integer = 0 To tnMenu.Nodes.Count - 1
                    tnPage = New TreeNode
                    tnPage = tnMenu.Nodes.Item(iPage)
                    saveDetails(tnPage.Tag)

                Next
            Next
        Next
        Call fillMenulevel()
    End Sub

    ''' <summary>
    ''' Same as savePage_Level, but over every window in the list, ticked or not.
    ''' </summary>
    Private Sub saveAllPage_Level()
        For i As Integer = 0 To chklistAvoided.Items.Count - 1
            'Check if items are already in db or not, if not save else continue with the loop
            If isExisting(cboUserGroup.SelectedValue, chklistAvoided.Items.Item(i)(0), cboActions.SelectedValue) = True Then
            Else
                saveDetails(chklistAvoided.Items.Item(i)(0))
            End If
        Next

        Call fillPagelevel()
    End Sub


    ''' <summary>
    ''' Walks upward from a parent. If none of its children is still ticked, it unticks the parent
    ''' and repeats for the grandparent. It stops at the first ancestor that keeps a ticked child,
    ''' or past the root. The handler is detached around the change so unticking the parent does not
    ''' run tvAvoidStructure_AfterCheck again for it.
    ''' </summary>
    Public Sub UncheckParent(ByVal PPnode As TreeNode)
        If PPnode IsNot Nothing Then
            For Each node As TreeNode In PPnode.Nodes
                If node.Checked Then
                    Return
                End If
            Next
            RemoveHandler PPnode.TreeView.AfterCheck, AddressOf Me.tvAvoidStructure_AfterCheck
            PPnode.Checked = False
            AddHandler PPnode.TreeView.AfterCheck, AddressOf Me.tvAvoidStructure_AfterCheck
            ' Recursive call                              
            UncheckParent(PPnode.Parent)
        End If
    End Sub

    ''' <summary>
    ''' Same upward walk for tvAllowStructure, detaching tvAllowStructure_AfterCheck instead.
    ''' </summary>
    Public Sub UncheckAllowParent(ByVal PPnode As TreeNode)
        If PPnode IsNot Nothing Then
            For Each node As TreeNode In PPnode.Nodes
                If node.Checked Then
                    Return
                End If
            Next
            RemoveHandler PPnode.TreeView.AfterCheck, AddressOf Me.tvAllowStructure_AfterCheck
            PPnode.Checked = False
            AddHandler PPnode.TreeView.AfterCheck, AddressOf Me.tvAllowStructure_AfterCheck
            ' Recursive call                              
            UncheckAllowParent(PPnode.Parent)
        End If
    End Sub
#End Region

#Region "    << DELETE >>   "
    ''' <summary>
    ''' Removes menu-level grants (ActionId IS NULL) for ticked bars, then their ticked menus, then
    ''' those menus' ticked submenus. Ticking a submenu also ticks its menu and bar, so removing one
    ''' submenu grant also issues deletes for its menu and bar rows.
    ''' </summary>
    Private Sub deleteMenu_Level()
        Dim tnBar As New TreeNode
        Dim tnMenu As New TreeNode
        Dim tnPage As New TreeNode
        For iBar As Integer = 0 To tvAllowStructure.Nodes.Count - 1
            tnBar = New TreeNode
            tnBar = tvAllowStructure.Nodes.Item(iBar)
            If tnBar.Checked = True Then

                mdlDatabase.deleteRecords("UserOption", "UserPowerID=" & cboUserGroup.SelectedValue & " AND ObjectId=" & tnBar.Tag & " AND ActionId IS NULL ", conReg, Nothing)
                'for the sub menus
                For iMenu As Integer = 0 To tnBar.Nodes.Count - 1
                    tnMenu = New TreeNode
                    tnMenu = tnBar.Nodes.Item(iMenu)
                    If tnMenu.Checked Then

                        mdlDatabase.deleteRecords("UserOption", "UserPowerID=" & cboUserGroup.SelectedValue & " AND ObjectId=" & tnMenu.Tag & " AND ActionId IS NULL ", conReg, Nothing)
                        'for pages
                        For iPage As Integer = 0 To tnMenu.Nodes.Count - 1
                            tnPage = New TreeNode
                            tnPage = tnMenu.Nodes.Item(iPage)
                            If tnPage.Checked Then
                                mdlDatabase.deleteRecords("UserOption", "UserPowerID=" & cboUserGroup.SelectedValue & " AND ObjectId=" & tnPage.Tag & " AND ActionId IS NULL ", conReg, Nothing)

                            End If
                        Next
                    End If
                Next
            End If
        Next
        Call fillMenulevel()
    End Sub

    ''' <summary>
    ''' Removes each ticked action of each ticked window; the window node's Tag is the ObjectId and
    ''' the action node's Tag is the ActionId. Ticking a window alone ticks all its actions through
    ''' tvAllowStructure_AfterCheck, so all of that window's grants are removed.
    ''' </summary>
    Private Sub deletePage_Level()
        Dim tnPage As New TreeNode
        Dim tnAction As New TreeNode

        For i As Integer = 0 To tvAllowStructure.Nodes.Count - 1
            tnPage = New TreeNode
            tnPage = tvAllowStructure.Nodes.Item(i)
            If tnPage.Checked = True Then
                For j As Integer = 0 To tnPage.Nodes.Count - 1
                    tnAction = New TreeNode
                    tnAction = tnPage.Nodes.Item(j)
                    If tnAction.Checked Then
                        mdlDatabase.deleteRecords("UserOption", "UserPowerID=" & cboUserGroup.SelectedValue & " AND ObjectId=" & tnPage.Tag & " AND ActionId=" & tnAction.Tag, conReg, Nothing)
                    End If
                Next
            End If
        Next
        Call fillPagelevel()
    End Sub

    ''' <summary>
    ''' Issues a null-action delete for every object shown in the allow tree, ticked or not. This
    ''' includes bars and menus shown only because something beneath them was granted.
    ''' </summary>
    Private Sub deleteAllMenu_Level()
        Dim tnBar As New TreeNode
        Dim tnMenu As New TreeNode
        Dim tnPage As New TreeNode

        Dim hstProperty As New Hashtable

        For iBar As Integer = 0 To tvAllowStructure.Nodes.Count - 1
            tnBar = New TreeNode
            tnBar = tvAllowStructure.Nodes.Item(iBar)
            mdlDatabase.deleteRecords("UserOption", "UserPowerId=" & cboUserGroup.SelectedValue & " AND ObjectId=" & tnBar.Tag & " AND ActionId IS NULL ", conReg, Nothing)
            'for the sub menus
            For iMenu As Integer = 0 To tnBar.Nodes.Count - 1
                tnMenu = New TreeNode
                tnMenu = tnBar.Nodes.Item(iMenu)

                mdlDatabase.deleteRecords("UserOption", "UserPowerId=" & cboUserGroup.SelectedValue & " AND ObjectId=" & tnMenu.Tag & " AND ActionId IS NULL ", conReg, Nothing)
                'for pages
                For iPage As Integer = 0 To tnMenu.Nodes.Count - 1
                    tnPage = New TreeNode
                    tnPage = tnMenu.Nodes.Item(iPage)
                    mdlDatabase.deleteRecords("UserOption", "UserPowerId=" & cboUserGroup.SelectedValue & " AND ObjectId=" & tnPage.Tag & " AND ActionId IS NULL ", conReg, Nothing)

                Next
            Next
        Next
        Call fillMenulevel()
    End Sub

    ''' <summary>
    ''' Acts on every window but removes only grants of the action selected in cboActions; the outer
    ''' node is a window and the inner node an action. Example: with cboActions on ActionId 5, a
    ''' window holding actions 5 and 7 loses only its 5 row. If no window holds that action, a
    ''' message is shown and nothing is deleted.
    ''' </summary>
    Private Sub deleteAllPage_Level()
        Dim tnMenu As New TreeNode
        Dim tnPage As New TreeNode

        Dim blnAction As Boolean = False
        For iPage As Integer = 0 To tvAllowStructure.Nodes.Count - 1
            tnMenu = New TreeNode
            tnMenu = tvAllowStructure.Nodes.Item(iPage)

            For iAction As Integer = 0 To tnMenu.Nodes.Count - 1
                tnPage = New TreeNode
                tnPage = tnMenu.Nodes.Item(iAction)

                If cboActions.SelectedValue = tnPage.Tag Then
                    mdlDatabase.deleteRecords("UserOption", "UserPowerId=" & cboUserGroup.SelectedValue & " AND ObjectId=" & tnMenu.Tag & " AND ActionId=" & tnPage.Tag, conReg, Nothing)
                    blnAction = True
                End If

            Next
        Next

        If blnAction = False Then mdlMsgBox.uMsgE("No action to avoid")

        Call fillPagelevel()

    End Sub
#End Region

    'FORM
    Private Sub frmUserPower_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failure during loading is reported through errorTrap after the cursor is reset, and
        ' the form stays open with whatever had been filled.
        Try
            Call init()
        Catch ex As Exception
            Me.Cursor = Cursors.Default

            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    'Items
    Private Sub cboApplication_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboApplication.SelectedIndexChanged
        Try
            ' Reacts only when the user is on this combo, so selection changes made while the
            ' combos are being filled do not trigger reloads.
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name <> "cboApplication" Then Exit Sub
            If Me.cboApplication.SelectedValue <> Nothing Then
                Call fillUserPower()
                Call fillLevel()
                ' Changing application resets group and level and hides the working controls, so
                ' no tree keeps data from the previous choice.
                Call mdlGeneral.uVisibleControls(False, tvAllowStructure, tvAvoidStructure, chklistAvoided, cboActions)
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default

            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboUserGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboUserGroup.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            ' Same focus test as for the application combo.
            If Me.ActiveControl.Name <> "cboUserGroup" Then Exit Sub
            If Me.cboUserGroup.SelectedValue <> Nothing Then
                ' A new group makes the shown trees stale, so the level returns to the placeholder
                ' and the controls stay hidden until a level is picked again.
                Call fillLevel()
                Call mdlGeneral.uVisibleControls(False, tvAllowStructure, tvAvoidStructure, chklistAvoided, cboActions)
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default

            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLevel.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name <> "cboLevel" Then Exit Sub
            ' Proceeds only for a real level; the placeholder falls to the Else branch, which
            ' hides every working control.
            If cboLevel.SelectedValue <> Nothing And cboLevel.SelectedValue <> -99999 Then
                If isValidLevel() = True Then
                    ' The Menu level shows both trees and fills them. The Window level replaces
                    ' the avoid tree with the window list and the action combo, while
                    ' tvAllowStructure shows windows and their actions.
                    If Me.cboLevel.SelectedValue = eUserLevel.uMenu Then

                        Call mdlGeneral.uVisibleControls(True, tvAvoidStructure, tvAllowStructure)
                        Call mdlGeneral.uVisibleControls(False, chklistAvoided, cboActions)
                        Call fillMenulevel()
                        Me.AutoScrollPosition = New Point(0, 0)
                    ElseIf Me.cboLevel.SelectedValue = eUserLevel.uPage Then

                        Call mdlGeneral.uVisibleControls(False, tvAvoidStructure)
                        Call mdlGeneral.uVisibleControls(True, chklistAvoided, tvAllowStructure, cboActions)
                        Call fillPagelevel()
                        Me.AutoScrollPosition = New Point(0, 0)
                    ElseIf Me.cboLevel.SelectedValue = -99999 Then
                        Call refreshItems()
                    End If

                    cboLevel.Focus()
                End If
            Else
                Call mdlGeneral.uVisibleControls(False, tvAllowStructure, tvAvoidStructure, chklistAvoided, cboActions)
            End If
        Catch ex As Exception
            mdlMsgBox.uMsgE(Err.Description)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' flag 1: Save needs something ticked on the granting side.
            If validButtons(1) Then
                If cboLevel.SelectedValue = eUserLevel.uMenu Then
                    Call saveMenu_Level()
                ElseIf cboLevel.SelectedValue = eUserLevel.uPage Then
                    Call savePage_Level()
                End If
                btnSave.Focus()
            End If
        Catch ex As Exception
            mdlMsgBox.uMsgE(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps ticks consistent in the avoid tree. A node's new state is pushed to its children,
    ''' which fires this handler again for each child and so reaches every descendant. Ticking a
    ''' node then ticks every ancestor, with the handler detached so a ticked ancestor does not tick
    ''' all of its other children. Unticking hands off to UncheckParent, which unticks ancestors
    ''' left with no ticked child.
    ''' </summary>
    Private Sub tvAvoidStructure_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAvoidStructure.AfterCheck
        Try
            Dim n As TreeNode = e.Node
            Dim ppnode As TreeNode = n.Parent

            ' Update children of node                                           
            For Each NODE_loopVariable As TreeNode In n.Nodes
                NODE_loopVariable.Checked = n.Checked
            Next


            If ppnode Is Nothing Then
                Exit Sub
            End If

            ' Update parent of node  
            If n.Checked = True Then
                While ppnode IsNot Nothing
                    RemoveHandler ppnode.TreeView.AfterCheck, AddressOf Me.tvAvoidStructure_AfterCheck
                    ppnode.Checked = True

                    AddHandler ppnode.TreeView.AfterCheck, AddressOf Me.tvAvoidStructure_AfterCheck
                    ' Top Level node
                    ppnode = ppnode.Parent
                End While
            Else
                UncheckParent(ppnode)
                'Else child and parent still check -> Do nothing

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error !")
        End Try
    End Sub
    Private Sub btnSaveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAll.Click
        Try
            ' flag 3 skips the tick checks in validCheck, so Save All proceeds with any selection.
            If validButtons(3) Then
                If cboLevel.SelectedValue = eUserLevel.uMenu Then
                    Call saveAllMenu_Level()
                ElseIf cboLevel.SelectedValue = eUserLevel.uPage Then
                    Call saveAllPage_Level()
                End If
                btnSaveAll.Focus()
            End If
        Catch ex As Exception
            mdlMsgBox.uMsgE(Err.Description)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try

            ' flag 2: Delete needs a tick in tvAllowStructure.
            If validButtons(2) Then
                If cboLevel.SelectedValue = eUserLevel.uMenu Then
                    ' A menu-level delete is refused while any Window-level grant still sits under
                    ' a ticked menu or submenu, as tested by isWindowLevelExist.
                    If isWindowLevelExist(2) = True Then
                        mdlMsgBox.uMsgE("Window level of selected options already exists.")
                    Else
                        Call deleteMenu_Level()
                    End If
                ElseIf Me.cboLevel.SelectedValue = eUserLevel.uPage Then
                    Call deletePage_Level()
                End If
                btnDelete.Focus()
            End If
        Catch ex As Exception
            mdlMsgBox.uMsgE(Err.Description)
        End Try
    End Sub

    Private Sub btnDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAll.Click
        Try

            If validButtons(3) Then
                If cboLevel.SelectedValue = eUserLevel.uPage Then
                    Call deleteAllPage_Level()

                ElseIf cboLevel.SelectedValue = eUserLevel.uMenu Then
                    ' Without an argument, isWindowLevelExist collects every node of the allow
                    ' tree, ticked or not.
                    If isWindowLevelExist() = True Then
                        mdlMsgBox.uMsgE("Window level of selected options already exists.")
                    Else
                        Call deleteAllMenu_Level()
                    End If
                End If
                btnDeleteAll.Focus()
            End If
        Catch ex As Exception
            mdlMsgBox.uMsgE(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of tvAvoidStructure_AfterCheck for the allow tree. Both levels use it, since the
    ''' Window level also shows its windows and actions here.
    ''' </summary>
    Private Sub tvAllowStructure_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAllowStructure.AfterCheck
        Try
            Dim n As TreeNode = e.Node
            ' Update children of node                                           
            For Each NODE_loopVariable As TreeNode In n.Nodes
                NODE_loopVariable.Checked = n.Checked
            Next


            Dim ppnode As TreeNode = n.Parent

            If ppnode Is Nothing Then
                Exit Sub
            End If

            ' Update parent of node   
            If n.Checked = True Then
                While ppnode IsNot Nothing

                    RemoveHandler ppnode.TreeView.AfterCheck, AddressOf Me.tvAllowStructure_AfterCheck
                    ppnode.Checked = True

                    AddHandler ppnode.TreeView.AfterCheck, AddressOf Me.tvAllowStructure_AfterCheck
                    ' Top Level node
                    ppnode = ppnode.Parent
                End While
            Else
                UncheckAllowParent(ppnode)

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error !")
        End Try
    End Sub


    Private Sub cboApplication_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboApplication.KeyDown
        Try
            ' Enter moves focus along the entry order: application, group, level.
            If e.KeyValue = Keys.Enter Then
                cboUserGroup.Focus()
            End If
        Catch ex As Exception
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboUserGroup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboUserGroup.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboLevel.Focus()
            End If
        Catch ex As Exception
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chklistAvoided_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles chklistAvoided.KeyDown
        Try
            ' From the window list, Enter moves to the action combo and from there to Save.
            If e.KeyValue = Keys.Enter Then
                cboActions.Focus()
            End If
        Catch ex As Exception
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboActions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboActions.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnSave.Focus()
            End If
        Catch ex As Exception
            mdlMsgBox.errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
