' Hides the main form's menu items that the logged-in role has not been granted. It uses the
' AppObjects catalogue and the UserOption grants stored for the application RALLEREL. hideMenu
' loads four tables into the form's fields, then walks the full catalogue once. For each
' ObjectName it knows, it builds a fixed slash-separated menu path and passes it to hideMenuItem
' when the role lacks the item. Leaf items are checked against the role's own grants, submenu
' groups against the parents of granted items, and the Reports menu against a union that climbs up
' to two levels. Two public flags record whether two particular reports were hidden.
Partial Public Class MainMenu
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Working tables filled by hideMenu. dt is the whole catalogue, dtTemp holds the role's grants
    ''' with their ParentId, dtSubChild holds the parents of granted type-2 items, and dtchild holds
    ''' the objects kept at the level where the query places type-0 objects. Each call replaces
    ''' them, so they reflect only the latest call.
    ''' </summary>
    Private dt, dtTemp, dtSubChild, dtchild As DataTable
    ''' <summary>
    ''' mainMenuflagFas becomes True when MNUTERMLYCONVERSIONSETTINGSREPORT is hidden, and
    ''' mainMenuflagPac when MNUPERIODICASSESSMENTREPORT is hidden. hideMenu never sets either back
    ''' to False, so a True value survives later calls on the same form instance.
    ''' </summary>
    Public mainMenuflagFas, mainMenuflagPac As Boolean

    ''' <summary>
    ''' Only hideMenuItem is called here and nothing is ever shown, so every item this method skips
    ''' keeps whatever visibility it already had.
    ''' </summary>
    Private Sub hideMenu()

        ' A role with power id 1 skips everything below and keeps every menu item. For any other
        ' role, all four tables are loaded and every catalogue row is checked.
        If gLoginUserPowerId <> 1 Then    'fetch associated menus which are not visible to the user in Form Load
            Dim strSQL As String
            ' The full catalogue for the application, granted or not, without type-3 objects. It
            ' drives the loop, so an object absent from this table is never examined even when
            ' granted. Ordering by ObjectType then SortOrder visits lower type numbers first.
            strSQL = " SELECT ObjectName,ObjectId FROM AppObjects " & _
                     " WHERE ObjectType <> " & 3 & " AND AppName=" & mdlGeneral.strSQL("RALLEREL") & " ORDER BY ObjectType, SortOrder"
            dt = New DataTable
            dt = getDataTable(strSQL, conReg, Nothing)
            ' The same catalogue restricted to objects the role holds a UserOption row for.
            ' ParentId is selected here because dt does not carry it, and the MNUENTRIES,
            ' MNUMASTERS and MNUSETTINGS cases look up children by it.
            strSQL = " SELECT ObjectName,UserOption.ObjectId,ParentId FROM AppObjects " & _
                        " INNER JOIN UserOption ON AppObjects.ObjectId=UserOption.ObjectId" & _
                        " WHERE ObjectType <> " & 3 & " AND UserPowerId = " & gLoginUserPowerId & " AND AppName=" & mdlGeneral.strSQL("RALLEREL") & " ORDER BY ObjectType, SortOrder"
            dtTemp = New DataTable
            dtTemp = getDataTable(strSQL, conReg, Nothing)
            ' Lists the parent of each type-2 object granted to the logged-in role. The submenu groups
            ' MNUSETTINGSREPORTS, MNUMARKENTRYREPORT, MNUREPORTCARDS and MNUGRAPHS stay visible
            ' whenever their ObjectId appears here.
            strSQL = " SELECT AppObjects.ObjectId, AppObjects.ObjectCaption, AppObjects.ObjectName" & _
                        " FROM (SELECT A2.ParentId, A2.ObjectType" & _
                        " FROM AppObjects AS A2 INNER JOIN UserOption ON A2.ObjectId = UserOption.ObjectId" & _
                        " WHERE (((A2.ObjectType)=" & 2 & ")) AND UserOption.UserPowerId=? AND A2.AppName=?)  AS A INNER JOIN AppObjects ON A.ParentId = AppObjects.ObjectId "
            Dim cmdSubChild As New OleDb.OleDbCommand(strSQL, conReg)
            ' OleDb binds ? markers by position, not by name. The first value added fills
            ' UserOption.UserPowerId and the second fills A2.AppName, so swapping these two
            ' AddWithValue calls would swap the bindings.
            cmdSubChild.Parameters.AddWithValue("?", gLoginUserPowerId)
            ' The application name is passed here as a plain value, while the other queries embed
            ' it through mdlGeneral.strSQL. Both must name the same application so that the four
            ' tables describe one catalogue.
            cmdSubChild.Parameters.AddWithValue("?", "RALLEREL")
            dtSubChild = New DataTable
            Dim daSubChild As New OleDb.OleDbDataAdapter(cmdSubChild)
            ' DataAdapter.Fill opens conReg if it is closed and returns it to its earlier state
            ' afterwards, so this step does not depend on the connection being open.
            daSubChild.Fill(dtSubChild)
            ' Three branches gather the objects to keep at the outer level. The first takes type-0
            ' objects the role holds directly. The second takes the parent A1 of each granted
            ' type-1 object. The third takes the grandparent of each granted type-2 object,
            ' reached through A2 and then A3. UNION ALL keeps duplicates and the outer SELECT
            ' DISTINCT removes them. The ORDER BY has no effect on the Select lookups below, and
            ' only the MNUREPORTS case reads this table.
            strSQL = " SELECT DISTINCT * FROM (SELECT AppObjects.ObjectId,ObjectCaption,SortOrder " & _
                     " FROM AppObjects " & _
                     " INNER JOIN UserOption on AppObjects.ObjectId=UserOption.ObjectId " & _
                     " WHERE UserPowerId=" & gLoginUserPowerId & " " & _
                     " AND AppName=" & mdlGeneral.strSQL("RALLEREL") & " AND ObjectType=" & 0 & " " & _
                     " UNION ALL SELECT A1.ObjectId,A1.ObjectCaption,A1.SortOrder " & _
                     " FROM (AppObjects " & _
                     " INNER JOIN UserOption  ON AppObjects.ObjectId=UserOption.ObjectId ) " & _
                     " INNER JOIN AppObjects A1 ON AppObjects.ParentId=A1.ObjectId " & _
                     " WHERE UserOption.UserPowerId=" & gLoginUserPowerId & " AND AppObjects.AppName=" & mdlGeneral.strSQL("RALLEREL") & " AND AppObjects.ObjectType= " & 1 & " " & _
                     " UNION ALL" & _
                     " SELECT AppObjects.ObjectId,AppObjects.ObjectCaption,AppObjects.SortOrder" & _
                     " FROM ((UserOption " & _
                     " INNER JOIN AppObjects A2 ON UserOption.ObjectId=A2.ObjectId) " & _
                     " INNER JOIN AppObjects A3 ON A2.ParentId = A3.ObjectId) " & _
                     " INNER JOIN AppObjects ON A3.ParentId = AppObjects.ObjectId" & _
                     " WHERE  A2.ObjectType=" & 2 & " AND A2.AppName=" & mdlGeneral.strSQL("RALLEREL") & " AND UserOption.UserPowerId =" & gLoginUserPowerId & " )A ORDER BY SortOrder "
            dtchild = New DataTable
            dtchild = getDataTable(strSQL, conReg, Nothing)
            ' Each catalogue row is handled on its own, and a row whose ObjectName matches no Case
            ' is skipped. MNUSUBSUBJECT, MNUSUBSUBJECTREPORTS and MNUSUBSUBJECTSETTINGS appear
            ' only inside paths, so this loop never hides those groups directly.
            For i As Integer = 0 To dt.Rows.Count - 1
                ' ObjectName chooses which path is used. Each path names the item after its
                ' enclosing menus, separated by slashes.
                Select Case dt.Rows(i)("ObjectName")


                    ' A top-level menu stays if the role holds at least one object whose ParentId
                    ' is this menu's ObjectId. Example: MNUENTRIES has ObjectId 10 and the role
                    ' holds MNUREMARKSENTRY with ParentId 10. The filter "ParentId=10" then
                    ' returns one row and the menu stays; with no such row it is hidden. Only
                    ' direct children count here.
                    Case "MNUENTRIES"
                        If dtTemp.Select("ParentId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES")
                        End If
                    Case "MNUASSESSMENTMARKENTRY"                        'AssessmentMarkEntry
                        ' A leaf item is hidden unless its ObjectId appears among the dtTemp rows.
                        ' The filter is built by joining the ObjectId value onto "ObjectId=", so
                        ' an id of 42 gives "ObjectId=42".
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUASSESSMENTMARKENTRY")
                        End If
                    Case "MNUTOOLMARKENTRY"                        'ToolMarkEntry
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUTOOLMARKENTRY")
                        End If
                    Case "MNUCRITERIAMARKENTRY"                        'CriteriaMarkEntry
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUCRITERIAMARKENTRY")
                        End If
                    Case "MNUSUBSUBJECTMARKENTRY"
                        ' Items in the sub-subject group take a three-part path: the entries menu,
                        ' then MNUSUBSUBJECT, then the item. The check itself is the same ObjectId
                        ' lookup in dtTemp.
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUSUBSUBJECT/MNUSUBSUBJECTMARKENTRY")
                        End If
                    Case "MNUSUBSUBJECTCONVERSION"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUSUBSUBJECT/MNUSUBSUBJECTCONVERSION")
                        End If
                    Case "MNUSUBSUBJECTTOOLMARKENTRY"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUSUBSUBJECT/MNUSUBSUBJECTTOOLMARKENTRY")
                        End If
                    Case "MNUREMARKSENTRY"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUREMARKSENTRY")
                        End If
                    Case "MNUATTENDANCEENTRY"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUATTENDANCEENTRY")
                        End If
                    Case "MNUASSESSMENTMERGE"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUASSESSMENTMERGE")
                        End If
                    Case "MNUIMPORTSTUDENTSATTENDANCE"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUIMPORTSTUDENTSATTENDANCE")
                        End If
                    Case "MNUPERIODICASSESSMENTCONVERSION"
                        ' Conversion items under the entries menu do not touch mainMenuflagFas or
                        ' mainMenuflagPac. Only two report cases further down set those flags.
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUPERIODICASSESSMENTCONVERSION")
                        End If
                    Case "MNUTERMLYCONVERSION"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUTERMLYCONVERSION")
                        End If
                    Case "MNUASSESSMENTTOOLMERGE"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNUASSESSMENTTOOLMERGE")
                        End If
                    Case "MNURANKGENERATION"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUENTRIES/MNURANKGENERATION")
                        End If
                    Case "MNUREPORTS"
                        ' Reports is the one top-level menu judged by dtchild instead of by direct
                        ' children, so it stays when the role holds an object two levels beneath
                        ' it. Example: the role holds only one type-2 item, with ParentId 57, and
                        ' object 57 has ParentId 50, the Reports ObjectId. The third union branch
                        ' then yields 50, "ObjectId=50" finds a row, and Reports stays.
                        If dtchild.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS")
                        End If
                    Case "MNUSETTINGSREPORTS"
                        ' Report groups are checked against dtSubChild. In the same example, 57 is
                        ' in dtSubChild, so the group with ObjectId 57 stays, while a sibling
                        ' group with no granted type-2 child is hidden.
                        If dtSubChild.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSETTINGSREPORTS")
                        End If
                    Case "MNUCOURSESUBJECTASSESSMENTREPORT"
                        ' Each settings report is checked against its own grant. Hiding the group
                        ' above does not stop these cases from running, because every row is
                        ' visited whatever was hidden earlier.
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSETTINGSREPORTS/MNUCOURSESUBJECTASSESSMENTREPORT")
                        End If
                    Case "MNUCOURSESUBJECTTOOLREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSETTINGSREPORTS/MNUCOURSESUBJECTTOOLREPORT")
                        End If
                    Case "MNUSTUDENTOPTIONSREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSETTINGSREPORTS/MNUSTUDENTOPTIONSREPORT")
                        End If
                    Case "MNUTERMLYCONVERSIONSETTINGSREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSETTINGSREPORTS/MNUTERMLYCONVERSIONSETTINGSREPORT")
                            ' The flag is set only when the report is actually hidden. A role that
                            ' holds this report leaves mainMenuflagFas unchanged, so a True left
                            ' by an earlier call on this form instance stays.
                            mainMenuflagFas = True
                        End If
                    Case "MNUUSERWISEMARKENTRYALLOTMENTREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSETTINGSREPORTS/MNUUSERWISEMARKENTRYALLOTMENTREPORT")
                        End If
                    Case "MNUCOURSESUBSUBJECTREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            ' These paths pass through MNUSUBSUBJECTREPORTS, which has no Case of
                            ' its own, so that group's visibility is left as it was.
                            hideMenuItem("MNUREPORTS/MNUSUBSUBJECTREPORTS/MNUCOURSESUBSUBJECTREPORT")
                        End If
                    Case "MNUCOURSESUBSUBJECTTOOLREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSUBSUBJECTREPORTS/MNUCOURSESUBSUBJECTTOOLREPORT")
                        End If
                    Case "MNUSUBSUBJECTMARKENTRYREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSUBSUBJECTREPORTS/MNUSUBSUBJECTMARKENTRYREPORT")
                        End If
                    Case "MNUSUBSUBJECTTOOLMARKENTRYREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSUBSUBJECTREPORTS/MNUSUBSUBJECTTOOLMARKENTRYREPORT")
                        End If
                    Case "MNUUSERWISESUBSUBJECTALLOTMENTREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUSUBSUBJECTREPORTS/MNUUSERWISESUBSUBJECTALLOTMENTREPORT")
                        End If
                    Case "MNUMARKENTRYREPORT"
                        ' The mark-entry report group uses the same dtSubChild test. It stays only
                        ' when it is the direct parent of some granted type-2 object.
                        If dtSubChild.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT")
                        End If
                    Case "MNUASSESSMENTMARKENTRYREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUASSESSMENTMARKENTRYREPORT")
                        End If
                    Case "MNUCOSCHOLASTICASSESSMENTMARKENTRYREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUCOSCHOLASTICASSESSMENTMARKENTRYREPORT")
                        End If
                    Case "MNUTOOLMARKENTRYREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUTOOLMARKENTRYREPORT")
                        End If
                    Case "MNUCRITERIAMARKENTRYREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUCRITERIAMARKENTRYREPORT")
                        End If
                    Case "MNUMARKENTRYMISSINGREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUMARKENTRYMISSINGREPORT")
                        End If
                    Case "MNUPERIODICASSESSMENTREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUPERIODICASSESSMENTREPORT")
                            ' This works like mainMenuflagFas above. mainMenuflagPac turns True
                            ' only when MNUPERIODICASSESSMENTREPORT is hidden, and hideMenu never
                            ' clears it.
                            mainMenuflagPac = True
                        End If
                    Case "MNUTERMREPORTPROMOTIONBASED"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUTERMREPORTPROMOTIONBASED")
                        End If
                    Case "MNUTERMREPORTDETAILED"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUTERMREPORTDETAILED")
                        End If
                    Case "MNUOVERALLREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUOVERALLREPORT")
                        End If
                    Case "MNUTABULATIONANALYSIS"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUTABULATIONANALYSIS")
                        End If
                    Case "MNUGRADECOUNTREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUGRADECOUNTREPORT")
                        End If
                    Case "MNUYEARLYOVERALLREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUYEARLYOVERALLREPORT")
                        End If
                    Case "MNUREMARKSENTRYREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUREMARKSENTRYREPORT")
                        End If
                    Case "MNUABSENTEESREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUABSENTEESREPORT")
                        End If
                    Case "MNUONLINEMARKENTRYUPLOADREPORT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUMARKENTRYREPORT/MNUONLINEMARKENTRYUPLOADREPORT")
                        End If

                    Case "MNUREPORTCARDS"
                        ' The report-cards group is kept by a grant on any of its type-2 children,
                        ' not by a grant on the group's own ObjectId. dtSubChild holds only the
                        ' parents of granted type-2 items.
                        If dtSubChild.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUREPORTCARDS")
                        End If
                    Case "MNUASSESSMENTREPORTCARD"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUREPORTCARDS/MNUASSESSMENTREPORTCARD")
                        End If
                    Case "MNUPERIODICASSESSMENTREPORTCARD"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUREPORTCARDS/MNUPERIODICASSESSMENTREPORTCARD")
                        End If
                    Case "MNUTERMREPORTCARD"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUREPORTCARDS/MNUTERMREPORTCARD")
                        End If
                    Case "MNUREPORTCARDMULTIPLE"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            ' Each card has its own check, so a role can see the report-cards
                            ' group while only some of its cards remain.
                            hideMenuItem("MNUREPORTS/MNUREPORTCARDS/MNUREPORTCARDMULTIPLE")
                        End If
                    Case "MNUFINALREPORTCARD"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUREPORTCARDS/MNUFINALREPORTCARD")
                        End If
                    Case "MNUFINALREPORTCARDEXACTFORMAT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUREPORTCARDS/MNUFINALREPORTCARDEXACTFORMAT")
                        End If
                    Case "MNUCOSCHOLASTICREPORTCARD"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUREPORTCARDS/MNUCOSCHOLASTICREPORTCARD")
                        End If
                    Case "MNUCOSCHOLASTICREPORTCARD"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUREPORTCARDS/MNUCOSCHOLASTICREPORTCARD")
                        End If
                    Case "MNUGRAPHS"
                        ' The graphs group follows the same rule. Granting the group itself, with
                        ' no graph below it, still hides it.
                        If dtSubChild.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUGRAPHS")
                        End If
                    Case "MNUDIVISIONWISEANALYSISGRAPH"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUGRAPHS/MNUDIVISIONWISEANALYSISGRAPH")
                        End If
                    Case "MNUSTUDENTWISEANALYSISGRAPH"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUGRAPHS/MNUSTUDENTWISEANALYSISGRAPH")
                        End If
                    Case "MNUSTAFFPERFORMANCEGRAPH"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUGRAPHS/MNUSTAFFPERFORMANCEGRAPH")
                        End If
                    Case "MNUSTUDENTPERFORMANCEGRAPH"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUGRAPHS/MNUSTUDENTPERFORMANCEGRAPH")
                        End If
                    Case "MNUHISTORYGRAPH"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUGRAPHS/MNUHISTORYGRAPH")
                        End If
                    Case "MNUGENERATESTUDENTDETAILS"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            ' These items sit directly under MNUREPORTS, so their paths have two
                            ' parts. Each is kept or hidden only by its own grant in dtTemp.
                            hideMenuItem("MNUREPORTS/MNUGENERATESTUDENTDETAILS")
                        End If
                    Case "MNUCBSEEXCELUPLOADSHEETCLASSX"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUCBSEEXCELUPLOADSHEETCLASSX")
                        End If
                    Case "MNUPROMOTIONLIST"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUREPORTS/MNUPROMOTIONLIST")
                        End If
                    Case "MNUMASTERS"                                           'Master
                        ' Masters uses the same direct-child rule as MNUENTRIES: it stays when any
                        ' granted row names its ObjectId as ParentId.
                        If dtTemp.Select("ParentId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS")
                        End If
                    Case "MNUASSESSMENTTYPE"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS/MNUASSESSMENTTYPE")
                        End If
                    Case "MNUASSESSMENT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS/MNUASSESSMENT")
                        End If
                    Case "MNUASSESSMENTTOOL"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS/MNUASSESSMENTTOOL")
                        End If
                    Case "MNUASSESSMENTCRITERIA"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS/MNUASSESSMENTCRITERIA")
                        End If

                    Case "MNUGRADINGSCALE"                                           'Master
                        ' The masters items are checked one by one against dtTemp. The first part
                        ' of each path names the masters group.
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS/MNUGRADINGSCALE")
                        End If
                    Case "MNUGRADE"                                           'Master
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS/MNUGRADE")
                        End If
                    Case "MNUSUBJECT"                                           'Master
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS/MNUSUBJECT")
                        End If
                    Case "MNUREMARKS"                                           'Master
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS/MNUREMARKS")
                        End If
                    Case "MNUPERIODICASSESSMENTGROUP"                                           'Master
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUMASTERS/MNUPERIODICASSESSMENTGROUP")
                        End If


                    Case "MNUSETTINGS"                         'Setting
                        ' Settings follows the same direct-child rule. The filter matches ParentId
                        ' against this single ObjectId only.
                        If dtTemp.Select("ParentId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS")
                        End If
                    Case "MNUCOURSEPART"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUCOURSEPART")
                        End If
                    Case "MNUCOURSESUBJECT"                        'CourseSubject
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUCOURSESUBJECT")
                        End If
                    Case "MNUCOURSESUBJECTASSESSMENTTYPE"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUCOURSESUBJECTASSESSMENTTYPE")
                        End If
                    Case "MNUSETASSESSMENTTYPEORDER"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUSETASSESSMENTTYPEORDER")
                        End If
                    Case "MNUCOURSESUBJECTASSESSMENT"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUCOURSESUBJECTASSESSMENT")
                        End If
                    Case "MNUSETASSESSMENTORDER"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUSETASSESSMENTORDER")
                        End If
                    Case "MNUCOURSESUBSUBJECT"                        'SubSubject
                        ' Sub-subject settings items take a three-part path through
                        ' MNUSUBSUBJECTSETTINGS. The check is still the item's own ObjectId in
                        ' dtTemp.
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUSUBSUBJECTSETTINGS/MNUCOURSESUBSUBJECT")
                        End If
                    Case "MNUSETSUBSUBJECTORDER"                        'SubSubject
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUSUBSUBJECTSETTINGS/MNUSETSUBSUBJECTORDER")
                        End If
                    Case "MNUCOURSESUBSUBJECTTOOL"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUSUBSUBJECTSETTINGS/MNUCOURSESUBSUBJECTTOOL")
                        End If
                    Case "MNUCOURSESUBJECTTOOL"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUCOURSESUBJECTTOOL")
                        End If
                    Case "MNUCOURSESUBJECTCRITERIA"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUCOURSESUBJECTCRITERIA")
                        End If
                    Case "MNUSETSTUDENTOPTIONAL"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUSETSTUDENTOPTIONAL")
                        End If
                    Case "MNUPERIODICASSESSMENTCONVERSIONSETTINGS"
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUPERIODICASSESSMENTCONVERSIONSETTINGS")
                        End If

                    Case "MNUTERMLYCONVERSIONSETTINGS"
                        ' Hiding MNUTERMLYCONVERSIONSETTINGS here does not touch mainMenuflagFas.
                        ' Only the MNUTERMLYCONVERSIONSETTINGSREPORT case sets that flag.
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUTERMLYCONVERSIONSETTINGS")
                        End If
                    Case "MNUCOURSEPROMOTIONSETTINGS"
                        ' When a role holds none of the listed items, the loop hides each one
                        ' separately. The direct-child checks and the Reports and group checks
                        ' then hide the enclosing menus as well.
                        If dtTemp.Select("ObjectId=" & dt.Rows(i)("ObjectId")).Count = 0 Then
                            hideMenuItem("MNUSETTINGS/MNUCOURSEPROMOTIONSETTINGS")
                        End If
                End Select
            Next
        End If

    End Sub
End Class
