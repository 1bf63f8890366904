' Builds the Mark Entry Missing report in ReportViewer1 from result tables the form has already
' filled. studWise chooses the layout: the student-wise path works on dtFinal1 and the other path
' works on dtFinal. Each path first sets flags for whether any row carries a tool or criteria id.
' When dtUserFinal has users, each row is then annotated with the users, user ids and staff names
' whose USAUserPower grants match the row's course subject, division, tool and optional subject,
' and the rows are narrowed to the user chosen in cboUser. The annotated table replaces the
' form-level table, and a Hashtable of report parameters goes with both tables to ViewRpt.
' ToSqlIdList turns id values into comma-joined integer text before they are placed in SQL.
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel
Imports Microsoft.Reporting.WinForms
Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns early after a message when the chosen table ends up with no rows; otherwise it binds
    ''' and shows the report. Each branch adds every parameter key exactly once to a fresh
    ''' htUserDet, which matters because Hashtable.Add throws on a duplicate key.
    ''' </summary>
    Private Sub viewReport()
        ' These two tables serve only as counters: rows with a non-empty tool or criteria id are
        ' imported into them, and afterward only Rows.Count is read.
        Dim dtFinalMarkEntryTool As New DataTable
        Dim dtFinalMarkEntryCriteria As New DataTable
        Dim dtUserMark As New DataTable
        Dim drUserDet() As DataRow
        Dim htUserDet As New Hashtable
        Dim strDivision As String = ""
        ' intCriteria and intTool stay 0 unless some row has a non-empty id, and they reach the
        ' report as StrCriteria and StrTool.
        Dim intCriteria As Integer = 0
        Dim intTool As Integer = 0

        htUserDet.Clear()

        ' When the combo's value is -9999 the report header shows "All"; otherwise it shows the
        ' selected division's display text.
        If cboDivision.SelectedValue <> -9999 Then
            strDivision = cboDivision.Text

        Else
            strDivision = "All"
        End If

        ' studWise = 1 takes the student-wise path over dtFinal1, and any other value works on
        ' dtFinal; every report branch still passes both tables to ViewRpt.
        If studWise = 1 Then


            ' Sorts by ClassNo, then Name, and replaces dtFinal1 with the sorted copy, so the
            ' annotation loop and the report both see rows in that order.
            Dim vNew As DataView = New DataView(dtFinal1)
            vNew.Sort = "ClassNo,Name"
            dtFinal1 = vNew.ToTable

            If dtFinal1.Rows.Count > 0 Then

                For intRow = 0 To dtFinal1.Rows.Count - 1
                    ' In VB a String compared to Nothing is compared to the empty string, and
                    ' DBNull.ToString gives an empty string, so a row is counted here only when
                    ' its id has text.
                    If dtFinal1.Rows(intRow)("CourseSubjectTrialToolId").ToString <> Nothing Then
                        drFinalMarkEntryTool = dtFinal1.Rows(intRow)
                        dtFinalMarkEntryTool.ImportRow(drFinalMarkEntryTool)

                    End If
                    If dtFinal1.Rows(intRow)("CourseSubjectToolCriteriaId").ToString <> Nothing Then
                        drFinalMarkEntryCriteria = dtFinal1.Rows(intRow)
                        dtFinalMarkEntryCriteria.ImportRow(drFinalMarkEntryCriteria)
                    End If
                Next
                If dtFinalMarkEntryTool.Rows.Count > 0 Then intTool = 1
                If dtFinalMarkEntryCriteria.Rows.Count > 0 Then intCriteria = 1

                ' With no users in dtUserFinal the report is shown without user columns (StrUSER
                ' "NO"); otherwise every row is annotated with the users who hold matching powers.
                If dtUserFinal.Rows.Count > 0 Then
                    ' Copy replaces the Clone, so dtUserMark becomes a full copy of the rows.
                    ' dtFinal1 is then emptied of rows and columns and is only reassigned after
                    ' the loop, so if the user filter below finds nothing it stays empty and the
                    ' "No Data" message appears.
                    dtUserMark = dtFinal1.Clone
                    dtUserMark = dtFinal1.Copy
                    dtFinal1.Clear()
                    UserShown = "YES"
                    ' These text columns receive the comma-joined names and ids built in the loop;
                    ' rows with no matching grant keep them null.
                    dtUserMark.Columns.Add("UserName")
                    dtUserMark.Columns.Add("UserId")
                    dtUserMark.Columns.Add("StaffName")
                    dtFinal1.Columns.Clear()
                    Dim strToolUsers As String = ""
                    Dim strUserId As String = ""
                    Dim strUserName As String = ""
                    Dim strStaffName As String = ""
                    Dim dtSubjectToolMapping As New DataTable
                    Dim dtUserPower As New DataTable
                    Dim dtUserStaffPower As New DataTable
                    Dim dtStaffName As New DataTable
                    ' For each row a WHERE suffix is built in strToolUsers: a ToolId condition
                    ' when the row has a tool, plus a SubjectId condition for optional subjects;
                    ' for example, ToolId 12 yields "AND ((USAUserPower.ToolId)=12)".
                    For upFilter = 0 To dtUserMark.Rows.Count - 1
                        strToolUsers = ""
                        If Not IsDBNull(dtUserMark.Rows(upFilter)("ToolId")) Then
                            strToolUsers = strToolUsers & "AND ((USAUserPower.ToolId)=" & dtUserMark.Rows(upFilter)("ToolId") & ")"
                        End If
                        ' For an optional subject (status "O") the query looks up the subject this
                        ' student chose, by CourseSubjectId and AdmissionNo; ToSqlIdList with
                        ' allowList False accepts a single integer only. Only the first result row
                        ' is used, and it also overwrites the row's SubjectName and SubjectId so
                        ' the report shows the chosen option.
                        If dtUserMark.Rows(upFilter)("SubjectStatus").ToString = "O" Then
                            dtSubjectToolMapping = getDataTable("SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId, USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectStatus
                                                        FROM USASubjectMaster INNER JOIN  USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                                        WHERE (USAStudentOptions.CourseSubjectId = " & dtUserMark.Rows(upFilter)("CourseSubjectId") & ") AND (USAStudentOptions.AdmissionNo = " & ToSqlIdList(dtUserMark.Rows(upFilter)("AdmissionNo"), False) & ")", conSchool)
                            'Optional
                            If dtSubjectToolMapping.Rows.Count > 0 Then
                                strToolUsers = strToolUsers & "AND ((USAUserPower.SubjectId) In (" & dtSubjectToolMapping.Rows(0)("SubjectId") & "))"
                                dtUserMark.Rows(upFilter)("SubjectName") = dtSubjectToolMapping.Rows(0)("SubjectName")
                                dtUserMark.Rows(upFilter)("SubjectId") = dtSubjectToolMapping.Rows(0)("SubjectId")
                            End If

                        End If

                        ' Grants must match the row's CourseSubjectId and DivisionId, and are then
                        ' narrowed by the tool and subject conditions appended from strToolUsers.
                        dtUserPower = getDataTable("SELECT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                                        FROM USAUserPower
                                        WHERE ((USAUserPower.CourseSubjectId)=" & dtUserMark.Rows(upFilter)("CourseSubjectId") & ") AND ((USAUserPower.DivisionId)=" & dtUserMark.Rows(upFilter)("DivisionId") & ") " & strToolUsers & "", conSchool)
                        ' When no grant matches, the row's user columns stay null and the
                        ' accumulators keep the empty values from their last reset.
                        If dtUserPower.Rows.Count > 0 Then
                            ' ToTable(True, "UserId") keeps one row per distinct UserId, so a user
                            ' with grants for several tools or subjects is listed only once.
                            dtUserStaffPower = dtUserPower.DefaultView.ToTable(True, "UserId")
                            For anoAdmin = 0 To dtUserStaffPower.Rows.Count - 1

                                ' Only users present in dtUserFinal are named. A UserId with no
                                ' entry there is skipped, but the loop still writes the id list
                                ' gathered so far to the row.
                                drUserDet = dtUserFinal.Select("UserId=" & dtUserStaffPower.Rows(anoAdmin)("UserId"))
                                If drUserDet.Length > 0 Then
                                    Dim dtUserList As New DataTable
                                    dtUserList = drUserDet.CopyToDataTable
                                    ' The first distinct user starts the lists and later users are
                                    ' appended; the choice goes by the position anoAdmin, not by
                                    ' whether anything has been appended yet. For example, users 3
                                    ' and 5 named A and B give UserId "3, 5" and UserName "A, B",
                                    ' while staff names are joined with a bare comma, as in
                                    ' "SA,SB".
                                    If anoAdmin = 0 Then
                                        strUserName = dtUserList.Rows(0)("Name")
                                        strUserId = dtUserStaffPower.Rows(anoAdmin)("UserId").ToString
                                        ' The RIGHT JOIN keeps the Users row even when
                                        ' StaffRegister has no match, in which case Name is null;
                                        ' the uNullStr check then skips the empty name and
                                        ' strStaffName is left unchanged.
                                        dtStaffName = getDataTable("SELECT  StaffRegister.StaffID, StaffRegister.Name
                                                    FROM StaffRegister RIGHT JOIN Users ON StaffRegister.UserID = Users.UserID
                                                    WHERE (((Users.UserID)=" & dtUserStaffPower.Rows(anoAdmin)("UserId") & "))", conReg)
                                        If dtStaffName.Rows.Count > 0 Then
                                            If uNullStr(dtStaffName.Rows(0)("Name")) <> "" Then
                                                strStaffName = dtStaffName.Rows(0)("Name")
                                            End If

                                        End If
                                    Else
                                        strUserName = strUserName & ", " & dtUserList.Rows(0)("Name")
                                        strUserId = strUserId & ", " & dtUserStaffPower.Rows(anoAdmin)("UserId").ToString

                                        dtStaffName = getDataTable("SELECT  StaffRegister.StaffID, StaffRegister.Name
                                                    FROM StaffRegister RIGHT JOIN Users ON StaffRegister.UserID = Users.UserID
                                                    WHERE (((Users.UserID)=" & dtUserStaffPower.Rows(anoAdmin)("UserId") & "))", conReg)
                                        If dtStaffName.Rows.Count > 0 Then
                                            If uNullStr(dtStaffName.Rows(0)("Name")) <> "" Then
                                                strStaffName = strStaffName & "," & dtStaffName.Rows(0)("Name")
                                            End If
                                        End If


                                    End If
                                End If
                                ' This is written on every pass, so the row holds the ids gathered
                                ' so far, and the last pass leaves the full list.
                                dtUserMark.Rows(upFilter)("UserId") = strUserId
                            Next
                            ' Names are stored once per row after all users are processed, and
                            ' then all four accumulators are cleared so the next row starts fresh.
                            dtUserMark.Rows(upFilter)("UserName") = strUserName
                            dtUserMark.Rows(upFilter)("StaffName") = strStaffName
                            strStaffName = ""
                            strUserName = ""
                            strUserId = ""
                            strToolUsers = ""
                        End If

                    Next

                    ' -9999 keeps every annotated row; any other value keeps only rows whose
                    ' UserId list holds it.
                    If cboUser.SelectedValue <> -9999 Then
                        ' Wrapping the list as ", " + UserId + "," puts a comma-space before each
                        ' id and a comma after it, so only a whole id matches. For UserId "3, 15"
                        ' the text becomes ", 3, 15,", which does not match "*, 5,*" for selection
                        ' 5 but does match for selection 15.
                        drUserDet = dtUserMark.Select("', ' + UserId + ',' LIKE '*, " & cboUser.SelectedValue & ",*'")
                        ' If no row matches, dtFinal1 keeps the empty state set above, and the "No
                        ' Data" message is shown.
                        If drUserDet.Length > 0 Then

                            dtFinal1 = drUserDet.CopyToDataTable
                        End If
                    Else
                        ' All annotated rows are kept; Copy replaces the Clone, so dtFinal1 ends
                        ' up with the rows plus the three added columns.
                        dtFinal1 = dtUserMark.Clone
                        dtFinal1 = dtUserMark.Copy
                    End If

                    UserShown = "YES"
                    If dtFinal1.Rows.Count > 0 Then

                        ' The same fourteen keys are added in all four report branches. Only
                        ' StrUSER and StrReportType vary, and here StrReportType marks the
                        ' student-wise layout.
                        htUserDet.Add("strparameter1", strDivision)
                        htUserDet.Add("studWise", studWise)
                        htUserDet.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
                        htUserDet.Add("StrPlace", gSchoolPlace)
                        htUserDet.Add("StrRptName", "Mark Entry Missing Report")
                        htUserDet.Add("StrReportType", "(Student - wise)")
                        htUserDet.Add("StrPart", cboPart.Text)
                        htUserDet.Add("StrTerm", cboTerm.Text)
                        htUserDet.Add("Str2", cboTrial.Text)
                        htUserDet.Add("Str1", cboAssessment.Text)
                        htUserDet.Add("StrCriteria", intCriteria)
                        htUserDet.Add("StrTool", intTool)
                        htUserDet.Add("StrCourse", cboCourse.Text)
                        htUserDet.Add("StrUSER", UserShown)
                        ' Both tables are passed with their dataset names and the rdlc file;
                        ' RefreshReport then renders the viewer's report before it is made
                        ' visible.
                        ViewRpt(ReportViewer1, dtFinal, dtFinal1, "dsMarkEntryMissingRpt", "dsStudWiseMarkEntryMissingRpt", "rdlcMarkEntryMissing.rdlc", htUserDet)
                        ReportViewer1.RefreshReport()
                        ReportViewer1.Visible = True
                    Else
                        uMsgE("No Data for Specified Condition")
                        Exit Sub
                    End If

                Else
                    ' Without user data dtFinal1 is reported as loaded, apart from the sort, and
                    ' StrUSER "NO" is passed.
                    UserShown = "NO"
                    htUserDet.Add("strparameter1", strDivision)
                    htUserDet.Add("studWise", studWise)
                    htUserDet.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
                    htUserDet.Add("StrPlace", gSchoolPlace)
                    htUserDet.Add("StrRptName", "Mark Entry Missing Report")
                    htUserDet.Add("StrReportType", "(Student - wise)")
                    htUserDet.Add("StrPart", cboPart.Text)
                    htUserDet.Add("StrTerm", cboTerm.Text)
                    htUserDet.Add("Str2", cboTrial.Text)
                    htUserDet.Add("Str1", cboAssessment.Text)
                    htUserDet.Add("StrCriteria", intCriteria)
                    htUserDet.Add("StrTool", intTool)
                    htUserDet.Add("StrCourse", cboCourse.Text)
                    htUserDet.Add("StrUSER", UserShown)
                    ViewRpt(ReportViewer1, dtFinal, dtFinal1, "dsMarkEntryMissingRpt", "dsStudWiseMarkEntryMissingRpt", "rdlcMarkEntryMissing.rdlc", htUserDet)
                    ReportViewer1.RefreshReport()
                    ReportViewer1.Visible = True
                End If

            Else
                ' Reached when dtFinal1 has no rows, so no report is bound and the viewer is left
                ' as it was.
                uMsgE("No Data for Specified Condition")

                Exit Sub
            End If
        Else
            ' Non-student-wise path: the same tool and criteria counting runs over dtFinal, and
            ' the handling of user annotation then depends on cboUser.
            If dtFinal.Rows.Count > 0 Then

                For rptFilter = 0 To dtFinal.Rows.Count - 1
                    If dtFinal.Rows(rptFilter)("CourseSubjectTrialToolId").ToString <> Nothing Then
                        drFinalMarkEntryTool = dtFinal.Rows(rptFilter)
                        dtFinalMarkEntryTool.ImportRow(drFinalMarkEntryTool)

                    End If
                    If dtFinal.Rows(rptFilter)("CourseSubjectToolCriteriaId").ToString <> Nothing Then
                        drFinalMarkEntryCriteria = dtFinal.Rows(rptFilter)
                        dtFinalMarkEntryCriteria.ImportRow(drFinalMarkEntryCriteria)
                    End If

                Next
                If dtFinalMarkEntryTool.Rows.Count > 0 Then intTool = 1
                If dtFinalMarkEntryCriteria.Rows.Count > 0 Then intCriteria = 1

                If dtUserFinal.Rows.Count > 0 Then
                    UserShown = "YES"
                    ' With -9999 every row is annotated as in the student-wise path. Any other
                    ' value builds a new table holding only the rows whose grants include that
                    ' user.
                    If cboUser.SelectedValue = -9999 Then
                        dtUserMark = dtFinal.Clone
                        dtUserMark = dtFinal.Copy
                        ' dtFinal is emptied of rows and columns here, and it is replaced by the
                        ' annotated copy at the end of this branch.
                        dtFinal.Clear()
                        UserShown = "YES"
                        dtUserMark.Columns.Add("UserName")
                        dtUserMark.Columns.Add("UserId")
                        dtUserMark.Columns.Add("StaffName")
                        dtFinal.Columns.Clear()
                        Dim strToolUsers As String = ""
                        Dim strUserId As String = ""
                        Dim strUserName As String = ""
                        Dim strStaffName As String = ""
                        Dim strAddstaff As String = ""
                        Dim dtSubjectToolMapping As New DataTable
                        Dim dtUserPower As New DataTable
                        Dim dtUserStaffPower As New DataTable
                        Dim dtStaffName As New DataTable
                        For upFilter = 0 To dtUserMark.Rows.Count - 1
                            strToolUsers = ""
                            If Not IsDBNull(dtUserMark.Rows(upFilter)("ToolId")) Then
                                strToolUsers = strToolUsers & "AND ((USAUserPower.ToolId)=" & dtUserMark.Rows(upFilter)("ToolId") & ")"
                            End If
                            ' Optional subjects here are matched over all options of the course
                            ' subject rather than one student's choice, and the row's subject
                            ' columns are left unchanged.
                            If dtUserMark.Rows(upFilter)("SubjectStatus").ToString = "O" Then
                                dtSubjectToolMapping = getDataTable("SELECT Distinct USAStudentOptions.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId
                                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtUserMark.Rows(upFilter)("CourseSubjectId") & "))", conSchool)
                                'Optional
                                If dtSubjectToolMapping.Rows.Count > 0 Then
                                    ' An OptionSubjectID other than a single space is treated as a
                                    ' comma-separated id list and normalised by ToSqlIdList, so "
                                    ' 4, 9" becomes "4,9". A value of exactly one space falls back
                                    ' to every distinct option SubjectId returned by the query.
                                    If dtUserMark.Rows(upFilter)("OptionSubjectID") <> " " Then
                                        strAddstaff = ToSqlIdList(dtUserMark.Rows(upFilter)("OptionSubjectID"), True)

                                    Else
                                        For i = 0 To dtSubjectToolMapping.Rows.Count - 1
                                            If i = 0 Then
                                                strAddstaff = dtSubjectToolMapping.Rows(i)("SubjectId").ToString
                                            Else
                                                strAddstaff = strAddstaff & "," & dtSubjectToolMapping.Rows(i)("SubjectId").ToString
                                            End If

                                        Next

                                    End If

                                    ' For example, SubjectIds 4 and 9 produce the condition "AND
                                    ' ((USAUserPower.SubjectId) In (4,9))".
                                    strToolUsers = strToolUsers & "AND ((USAUserPower.SubjectId) In (" & strAddstaff & "))"
                                End If
                            End If
                            dtUserPower = getDataTable("SELECT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                                        FROM USAUserPower
                                        WHERE ((USAUserPower.CourseSubjectId)=" & dtUserMark.Rows(upFilter)("CourseSubjectId") & ") AND ((USAUserPower.DivisionId)=" & dtUserMark.Rows(upFilter)("DivisionId") & ") " & strToolUsers & "", conSchool)
                            If dtUserPower.Rows.Count > 0 Then
                                ' Gives one entry per distinct UserId; names and ids are then
                                ' gathered as in the student-wise loop.
                                dtUserStaffPower = dtUserPower.DefaultView.ToTable(True, "UserId")
                                For anoAdmin = 0 To dtUserStaffPower.Rows.Count - 1

                                    drUserDet = dtUserFinal.Select("UserId=" & dtUserStaffPower.Rows(anoAdmin)("UserId"))
                                    If drUserDet.Length > 0 Then
                                        Dim dtUserList As New DataTable
                                        dtUserList = drUserDet.CopyToDataTable
                                        If anoAdmin = 0 Then
                                            strUserName = dtUserList.Rows(0)("Name")
                                            strUserId = dtUserStaffPower.Rows(anoAdmin)("UserId").ToString
                                            dtStaffName = getDataTable("SELECT  StaffRegister.StaffID, StaffRegister.Name
                                                    FROM StaffRegister RIGHT JOIN Users ON StaffRegister.UserID = Users.UserID
                                                    WHERE (((Users.UserID)=" & dtUserStaffPower.Rows(anoAdmin)("UserId") & "))", conReg)
                                            If dtStaffName.Rows.Count > 0 Then
                                                If uNullStr(dtStaffName.Rows(0)("Name")) <> "" Then
                                                    strStaffName = dtStaffName.Rows(0)("Name")
                                                End If
                                            End If

                                        Else
                                            strUserName = strUserName & ", " & dtUserList.Rows(0)("Name")
                                            strUserId = strUserId & ", " & dtUserStaffPower.Rows(anoAdmin)("UserId").ToString
                                            ' This lookup also selects Users.UserID, but only Name
                                            ' is read.
                                            dtStaffName = getDataTable("SELECT Users.UserID, StaffRegister.StaffID, StaffRegister.Name
                                                    FROM StaffRegister RIGHT JOIN Users ON StaffRegister.UserID = Users.UserID
                                                    WHERE (((Users.UserID)=" & dtUserStaffPower.Rows(anoAdmin)("UserId") & "))", conReg)
                                            If dtStaffName.Rows.Count > 0 Then
                                                If uNullStr(dtStaffName.Rows(0)("Name")) <> "" Then
                                                    strStaffName = strStaffName & "," & dtStaffName.Rows(0)("Name")
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Updated on every pass, so the row always holds the ids
                                    ' gathered so far.
                                    dtUserMark.Rows(upFilter)("UserId") = strUserId

                                Next
                                dtUserMark.Rows(upFilter)("UserName") = strUserName
                                dtUserMark.Rows(upFilter)("StaffName") = strStaffName
                                ' The reset also clears strAddstaff, so the next row's option list
                                ' is rebuilt from scratch.
                                strStaffName = ""
                                strUserName = ""
                                strToolUsers = ""
                                strUserId = ""
                                strAddstaff = ""
                            End If
                        Next
                        ' dtFinal now holds every row with its user columns; rows without a
                        ' matching grant keep those columns null.
                        dtFinal = dtUserMark.Clone
                        dtFinal = dtUserMark.Copy
                    Else
                        ' Only the schema is cloned, so dtUserMark starts empty and receives just
                        ' the rows for the chosen user, while dtFinal keeps its rows for the loop.
                        dtUserMark = dtFinal.Clone
                        dtUserMark.Columns.Add("UserName")
                        dtUserMark.Columns.Add("UserId")
                        dtUserMark.Columns.Add("StaffName")
                        Dim strToolUsers As String = ""
                        Dim strUserId As String = ""
                        Dim strUserName As String = ""
                        Dim strStaffName As String = ""
                        Dim strAddstaff As String = ""
                        ' intRow is the index that the next import into dtUserMark will take, and
                        ' intAddUser marks that the chosen user holds a grant for the current row.
                        Dim intRow As Integer = 0
                        Dim intAddUser As Integer = 0
                        Dim dtSubjectToolMapping As New DataTable
                        Dim dtUserPower As New DataTable
                        Dim dtUserStaffPower As New DataTable
                        Dim dtStaffName As New DataTable
                        For upFilter = 0 To dtFinal.Rows.Count - 1
                            strToolUsers = ""
                            If Not IsDBNull(dtFinal.Rows(upFilter)("ToolId")) Then
                                strToolUsers = strToolUsers & "AND ((USAUserPower.ToolId)=" & dtFinal.Rows(upFilter)("ToolId") & ")"
                            End If
                            If dtFinal.Rows(upFilter)("SubjectStatus").ToString = "O" Then
                                dtSubjectToolMapping = getDataTable("SELECT Distinct USAStudentOptions.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId
                                                    FROM USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                                    WHERE (((USAStudentOptions.CourseSubjectId)=" & dtFinal.Rows(upFilter)("CourseSubjectId") & "))", conSchool)
                                ' Every option SubjectId of the course subject is used here;
                                ' OptionSubjectID is not consulted.
                                If dtSubjectToolMapping.Rows.Count > 0 Then
                                    For i = 0 To dtSubjectToolMapping.Rows.Count - 1
                                        If i = 0 Then
                                            strAddstaff = dtSubjectToolMapping.Rows(i)("SubjectId").ToString
                                        Else
                                            strAddstaff = strAddstaff & "," & dtSubjectToolMapping.Rows(i)("SubjectId").ToString
                                        End If
                                    Next
                                    strToolUsers = strToolUsers & "AND ((USAUserPower.SubjectId) In (" & strAddstaff & "))"
                                End If
                            End If
                            dtUserPower = getDataTable("SELECT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId
                                        FROM USAUserPower
                                        WHERE ((USAUserPower.CourseSubjectId)=" & dtFinal.Rows(upFilter)("CourseSubjectId") & ") AND ((USAUserPower.DivisionId)=" & dtFinal.Rows(upFilter)("DivisionId") & ") " & strToolUsers & "", conSchool)
                            If dtUserPower.Rows.Count > 0 Then
                                dtUserStaffPower = dtUserPower.DefaultView.ToTable(True, "UserId")
                                For a = 0 To dtUserStaffPower.Rows.Count - 1
                                    ' Only the grant whose UserId equals cboUser's value counts,
                                    ' so each kept row names a single user rather than a list.
                                    If cboUser.SelectedValue = dtUserStaffPower.Rows(a)("UserId") Then
                                        drUserDet = dtUserFinal.Select("UserId=" & dtUserStaffPower.Rows(a)("UserId"))
                                        If drUserDet.Length > 0 Then
                                            Dim dtUserList As New DataTable
                                            dtUserList = drUserDet.CopyToDataTable
                                            ' The flag is set only when the user is also found in
                                            ' dtUserFinal, so a grant alone does not keep the row.
                                            intAddUser = 1
                                            strUserName = dtUserList.Rows(0)("Name")
                                            strUserId = dtUserStaffPower.Rows(a)("UserId").ToString
                                            dtStaffName = getDataTable("SELECT  StaffRegister.StaffID, StaffRegister.Name
                                                    FROM StaffRegister RIGHT JOIN Users ON StaffRegister.UserID = Users.UserID
                                                    WHERE (((Users.UserID)=" & dtUserStaffPower.Rows(a)("UserId") & "))", conReg)
                                            If dtStaffName.Rows.Count > 0 Then
                                                If uNullStr(dtStaffName.Rows(0)("Name")) <> "" Then
                                                    strStaffName = dtStaffName.Rows(0)("Name")
                                                End If
                                            End If
                                        End If
                                    End If
                                Next

                                ' dtUserMark started empty and gains one row per import, so intRow
                                ' equals the new row's index; after two kept rows, for example,
                                ' the third import lands at index 2.
                                If intAddUser = 1 Then
                                    dtUserMark.ImportRow(dtFinal.Rows(upFilter))
                                    dtUserMark.Rows(intRow)("UserName") = strUserName
                                    dtUserMark.Rows(intRow)("UserId") = strUserId
                                    dtUserMark.Rows(intRow)("StaffName") = strStaffName
                                    ' strUserName and strUserId are not reset, but they are only
                                    ' written to a row right after a match has set them.
                                    strStaffName = ""
                                    intRow = intRow + 1
                                    intAddUser = 0
                                End If
                            End If
                        Next
                        ' The original rows are dropped and dtFinal is replaced by the filtered
                        ' table; if no rows matched it ends up empty and the message below is
                        ' shown.
                        dtFinal.Clear()
                        dtFinal.Columns.Clear()
                        dtFinal = dtUserMark.Clone
                        dtFinal = dtUserMark.Copy

                    End If
                    ' Uses the same parameter set as the student-wise branch, except that
                    ' StrReportType is a single space.
                    If dtFinal.Rows.Count > 0 Then
                        UserShown = "YES"
                        htUserDet.Add("strparameter1", strDivision)
                        htUserDet.Add("studWise", studWise)
                        htUserDet.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
                        htUserDet.Add("StrPlace", gSchoolPlace)
                        htUserDet.Add("StrRptName", "Mark Entry Missing Report")
                        htUserDet.Add("StrReportType", " ")
                        htUserDet.Add("StrPart", cboPart.Text)
                        htUserDet.Add("StrTerm", cboTerm.Text)
                        htUserDet.Add("Str2", cboTrial.Text)
                        htUserDet.Add("Str1", cboAssessment.Text)
                        htUserDet.Add("StrCriteria", intCriteria)
                        htUserDet.Add("StrTool", intTool)
                        htUserDet.Add("StrCourse", cboCourse.Text)
                        htUserDet.Add("StrUSER", UserShown)
                        ViewRpt(ReportViewer1, dtFinal, dtFinal1, "dsMarkEntryMissingRpt", "dsStudWiseMarkEntryMissingRpt", "rdlcMarkEntryMissing.rdlc", htUserDet)
                        ReportViewer1.RefreshReport()
                        ReportViewer1.Visible = True
                    Else
                        uMsgE("No Data for Specified Condition")
                        Exit Sub
                    End If

                Else
                    ' No user data: dtFinal is reported as loaded, with StrUSER "NO".
                    UserShown = "NO"
                    htUserDet.Add("strparameter1", strDivision)
                    htUserDet.Add("studWise", studWise)
                    htUserDet.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
                    htUserDet.Add("StrPlace", gSchoolPlace)
                    htUserDet.Add("StrRptName", "Mark Entry Missing Report")
                    htUserDet.Add("StrReportType", " ")
                    htUserDet.Add("StrPart", cboPart.Text)
                    htUserDet.Add("StrTerm", cboTerm.Text)
                    htUserDet.Add("Str2", cboTrial.Text)
                    htUserDet.Add("Str1", cboAssessment.Text)
                    htUserDet.Add("StrCriteria", intCriteria)
                    htUserDet.Add("StrTool", intTool)
                    htUserDet.Add("StrCourse", cboCourse.Text)
                    htUserDet.Add("StrUSER", UserShown)
                    ViewRpt(ReportViewer1, dtFinal, dtFinal1, "dsMarkEntryMissingRpt", "dsStudWiseMarkEntryMissingRpt", "rdlcMarkEntryMissing.rdlc", htUserDet)
                    ReportViewer1.RefreshReport()
                    ReportViewer1.Visible = True

                End If

            Else
                ' dtFinal had no rows, so no report is bound.
                uMsgE("No Data for Specified Condition")

                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns an id value into integer text ready for SQL. Each part is trimmed, parsed as a Long
    ''' with the invariant culture and written back, so "+7" becomes "7" and " 12, 5" with allowList
    ''' True becomes "12,5". Text that is not an integer throws FormatException, and a value beyond
    ''' Long range throws OverflowException, so the returned text holds only integers joined by
    ''' commas.
    ''' </summary>
    Private Function ToSqlIdList(ByVal value As Object, ByVal allowList As Boolean) As String
        ' With allowList False the whole value is one part, so "3,4" fails to parse instead of
        ' being split.
        Dim parts() As String = If(allowList, value.ToString.Split(","c), New String() {value.ToString})
        For i = 0 To parts.Length - 1
            parts(i) = Long.Parse(parts(i).Trim, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
        Next
        Return String.Join(",", parts)
    End Function

End Class
