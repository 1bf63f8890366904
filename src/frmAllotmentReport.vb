''' <summary>
''' A Windows Forms report screen that lets the user narrow teaching allotments by course, division,
''' part, subject and user through cascading combo boxes, then renders the matching rows in the
''' rvAllotment report viewer. The fill methods chain in a fixed order, each reading the selections
''' of the combos filled before it, and the SelectedIndexChanged handlers rerun the downstream fills
''' when a combo the user is working in changes. viewReport turns the same selections into a WHERE
''' clause, runs one main query on conSchool and then enriches each row. It adds user names from
''' conReg and optional-subject names from student options. It passes the resulting table plus
''' header strings and layout flags to ViewRpt.
''' </summary>
Public Class frmAllotmentReport
    ''' <summary>
    ''' These four fields hold the report header lines and the optional-subject flag; viewReport
    ''' rebuilds them on every view before they are copied into the report parameters.
    ''' </summary>
    Dim StrDivision As String = ""
    Dim StrPart As String = ""
    Dim StrSubject As String = ""
    Dim StrOptionSubject As String = ""

    ''' <summary>
    ''' Entry point from the Load handler: applies the shared title and icon, then fills every
    ''' combo.
    ''' </summary>
    Private Sub init()
        mdlForm.showTitleIcon(Me)
        initForm()
    End Sub

    Private Sub initForm()
        Call refreshForm()
        cboCourse.Focus()
    End Sub

    ''' <summary>
    ''' Repopulates all combos and hides the viewer, so a report built from earlier selections is
    ''' never left visible next to reset filters.
    ''' </summary>
    Private Sub refreshForm()
        Call initCombo()
        rvAllotment.Visible = False
        cboCourse.Focus()
    End Sub

    ''' <summary>
    ''' Order matters: divisions depend on the course, parts on course and division, subjects on
    ''' course and part, and users on course, division and part.
    ''' </summary>
    Private Sub initCombo()
        Call fillCourse()
        Call fillDivision()
        Call fillPart()
        Call fillSubject()
        Call fillUser()
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' A selected value of -9999 is treated throughout this form as no filter. When no course
        ' is chosen, divisions of every course are listed via a join to Courses so they can be
        ' ordered by CourseOrder; otherwise only that course's divisions are listed, in SlOrder.
        If cboCourse.SelectedValue = -9999L Then
            ucboFillBySort("Divisions.DivisionID", "Divisions.Description", "Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)", cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & CLng(cboCourse.SelectedValue), cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillPart()
        cboPart.DataSource = Nothing
        ' Seeding with "1=1" lets each optional filter be appended as " And ..." without checking
        ' whether it is the first condition.
        Dim Str As String = "1=1"

        If cboCourse.SelectedValue <> -9999L Then Str = Str & " And USACoursePart.CourseId=" & CLng(cboCourse.SelectedValue)
        If cboDivision.SelectedValue <> -9999L Then Str = Str & " And DivisionID=" & CLng(cboDivision.SelectedValue)

        ' Parts are always restricted to the three ids in gcnstPart1Id, gcnstPart2Id and
        ' gcnstPart3Id, and DISTINCT collapses the duplicates the division join produces.
        ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", " USAPartMaster INNER JOIN ((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) ON USAPartMaster.PartId = USACoursePart.PartId WHERE " & Str & " And USAPartMaster.PartId In (" & gcnstPart1Id & "," & gcnstPart2Id & "," & gcnstPart3Id & ")", cboPart, conSchool, True, False, False, False, False, "2", "Asc", "PartOrder", Nothing)
    End Sub

    Private Sub fillSubject()
        cboSubject.DataSource = Nothing

        Dim Str As String = "1=1"

        If cboCourse.SelectedValue <> -9999L Then Str = Str & " And USACoursePart.CourseId=" & CLng(cboCourse.SelectedValue)

        ' With no part chosen the subject list covers all three configured parts rather than every
        ' part.
        If cboPart.SelectedValue = -9999L Then
            Str = Str & " And USACoursePart.PartId In (" & gcnstPart1Id & "," & gcnstPart2Id & "," & gcnstPart3Id & ")"
        Else
            Str = Str & " And USACoursePart.PartId=" & CLng(cboPart.SelectedValue)
        End If

        ' The two calls differ only in sort column: SubjectName when spanning all courses, the
        ' per-course SlOrder when one course is chosen.
        If cboCourse.SelectedValue = -9999L Then
            ucboFillBySort("distinct USASubjectMaster.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster RIGHT JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId Where " & Str, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "SubjectName", Nothing)
        Else
            ucboFillBySort("distinct USASubjectMaster.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster RIGHT JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId Where " & Str, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    Private Sub fillUser()
        cboUser.DataSource = Nothing
        Dim dt As DataTable
        ' Users live on the conReg connection while allotments live on conSchool. The qualifying
        ' user ids are therefore gathered here first and then passed into the Users query as an IN
        ' list.
        Dim StrCondition As String = "1=1"
        Dim StrUser As String = ""

        If cboCourse.SelectedValue <> -9999L Then StrCondition = StrCondition & " And Divisions.CourseId=" & CLng(cboCourse.SelectedValue)
        If cboDivision.SelectedValue <> -9999L Then StrCondition = StrCondition & " And Divisions.DivisionID=" & CLng(cboDivision.SelectedValue)

        If cboPart.SelectedValue = -9999L Then
            StrCondition = StrCondition & " And USACoursePart.PartId In (" & gcnstPart1Id & "," & gcnstPart2Id & "," & gcnstPart3Id & ")"
        Else
            StrCondition = StrCondition & " And USACoursePart.PartId=" & CLng(cboPart.SelectedValue)
        End If

        ' Selects each user holding a USAUserPower row that matches the course, division and part
        ' filters; the subject selection is not applied to this list.
        dt = getDataTable("SELECT DISTINCT USAUserPower.UserId
                   FROM (USACoursePart RIGHT JOIN (USACourseSubject RIGHT JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID
                    WHERE " & StrCondition, conSchool, Nothing)

        ' Builds a comma-separated list, adding a comma after every id but the last; for rows with
        ' UserId 4 and 7 the loop yields "4,7".
        If dt.Rows.Count Then
            For i As Integer = 0 To dt.Rows.Count - 1
                StrUser = StrUser & CLng(dt.Rows(i)("UserId")).ToString
                StrUser = StrUser & If(i < (dt.Rows.Count - 1), ",", String.Empty)
            Next
        End If

        ' With no matching ids, the always-false "1=2" condition fills the user combo with no
        ' users.
        If StrUser = "" Then
            ucboFillBySort("UserID", "Name", "Users where 1=2", cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("UserID", "Name", "Users where UserID IN(" & StrUser & ")", cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Returns True unless the course check matches, in which case focus goes back to the course
    ''' combo and a message is shown; btnView_Click converts the result with CBool.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999L Then
            cboCourse.Select()
            uMsgE("Select Course")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Builds the report dataset in three passes over the main query result: optional-subject
    ''' names, a tool presence check, then user names. It then either shows the report or reports
    ''' that nothing matched.
    ''' </summary>
    Private Sub viewReport()
        Dim UserId As Integer
        Dim StrCondition As String = "1=1"
        Dim StrUser As String = "1=1"
        Dim dtp As DataTable
        Dim dt1 As DataTable
        Dim Dt2 As DataTable
        Dim pHash As New Hashtable
        Dim StrTool As String
        ' Both flags start at "No" each time, so a previous view's findings never carry over.
        StrOptionSubject = "No"
        StrTool = "No"

        ' Each non -9999 combo adds one condition and, for division, part and subject, also sets a
        ' header line with the combo's text; unselected filters leave their header line empty.
        If cboCourse.SelectedValue <> -9999L Then StrCondition = StrCondition & " And Divisions.CourseId=" & CLng(cboCourse.SelectedValue)

        If cboDivision.SelectedValue <> -9999L Then
            StrCondition = StrCondition & " AND USAUserPower.DivisionId=" & CLng(cboDivision.SelectedValue)

            StrDivision = "Division     :  " & cboDivision.Text
        Else
            StrDivision = ""
        End If

        If cboPart.SelectedValue <> -9999L Then
            StrCondition = StrCondition & "And USACoursePart.PartId= " & CLng(cboPart.SelectedValue)

            StrPart = "Part            :  " & cboPart.Text
        Else
            StrPart = ""
        End If

        If cboSubject.SelectedValue <> -9999L Then
            StrCondition = StrCondition & "And USACourseSubject.SubjectId = " & CLng(cboSubject.SelectedValue)

            StrSubject = "Subject     :  " & cboSubject.Text
        Else
            StrSubject = ""
        End If

        If cboUser.SelectedValue <> -9999L Then StrCondition = StrCondition & "And USAUserPower.UserId= " & CLng(cboUser.SelectedValue)

        ' The ORDER BY mirrors the display order used by the combos: course order, division order
        ' and name, subject order, then optional subject and tool name.
        dtp = getDataTable(
                    "SELECT USAUserPower.UserId, Divisions.CourseID, USAUserPower.DivisionId, Divisions.Description AS Divisions, USACoursePart.PartId, USAPartMaster.PartName AS Parts, USASubjectMaster.SubjectName, USACourseSubject.SubjectId, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder, USAUserPower.SubjectId AS OptionalSubID, USASubjectMaster.SubjectStatus, USAToolMaster.ToolId, USAToolMaster.ToolName,Divisions.SlOrder as DivOrder, Courses.CourseOrder
                  FROM USAToolMaster RIGHT JOIN (USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN (((Courses RIGHT JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (Divisions INNER JOIN USAUserPower ON Divisions.DivisionId = USAUserPower.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USAUserPower.ToolId
                  WHERE (" & StrCondition & ")
                  ORDER BY Courses.CourseOrder, Divisions.SlOrder,Divisions.Description, USACourseSubject.SlOrder, USAUserPower.SubjectId, USAToolMaster.ToolName",
                    conSchool, Nothing)

        ' These two columns are not in the query result and are filled per row below from separate
        ' lookups.
        dtp.Columns.Add("UserName")
        dtp.Columns.Add("OptionalSubject")

        If dtp.Rows.Count Then
            For i As Integer = 0 To dtp.Rows.Count - 1
                ' Only rows whose subject is marked "O" and that carry an OptionalSubID get a
                ' lookup. The first matching student option supplies the subject name shown.
                If dtp.Rows(i)("SubjectStatus").ToString = "O" AndAlso Not IsDBNull(dtp.Rows(i)("OptionalSubID")) Then
                    Dt2 = getDataTable("SELECT DISTINCT USAStudentOptions.CourseSubjectId, USAStudentOptions.SubjectId, USASubjectMaster.SubjectName
                                    FROM (USASubjectMaster INNER JOIN USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId) INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo
                                WHERE (((USAStudentOptions.CourseSubjectId)=" & CLng(dtp.Rows(i)("CourseSubjectId")) & ") AND ((USAStudentOptions.SubjectId)=" & CLng(dtp.Rows(i)("OptionalSubID")) & "));", conSchool, Nothing)

                    If Dt2.Rows.Count Then dtp.Rows(i)("OptionalSubject") = Dt2.Rows(0)("SubjectName")
                    Dt2.Rows.Clear()

                    ' The flag is set as soon as any optional row is seen, even when the
                    ' student-option lookup returns no name for it.
                    StrOptionSubject = "Yes"
                End If
            Next
        End If

        If dtp.Rows.Count > 0 Then
            For i As Integer = 0 To dtp.Rows.Count - 1
                ' StrTool becomes "Yes" if at least one row has a tool attached; rows without a
                ' tool leave it unchanged.
                If Not IsDBNull(dtp.Rows(i)("ToolId")) Then
                    StrTool = "Yes"
                End If
            Next
        End If

        Dim StrTable As Integer = 0

        ' Maps the two flags to a layout code for the report. Both "Yes" gives 1, optional
        ' subjects without tools gives 3, and every case without optional subjects gives 2. For
        ' example, optional rows but no ToolId anywhere selects 3.
        If StrOptionSubject = "Yes" And StrTool = "Yes" Then
            StrTable = 1
        ElseIf StrOptionSubject = "Yes" And StrTool = "No" Then
            StrTable = 3
        ElseIf StrOptionSubject = "No" And StrTool = "Yes" Then
            StrTable = 2
        ElseIf StrOptionSubject = "No" And StrTool = "No" Then
            StrTable = 2
        End If

        If dtp.Rows.Count Then
            For i As Integer = 0 To dtp.Rows.Count - 1
                ' Names are fetched one query per row from conReg, since Users cannot be joined
                ' into the conSchool query; a user id missing there leaves UserName empty.
                UserId = dtp.Rows(i)("UserId")

                StrUser = "Users.UserID= " & UserId

                dt1 = getDataTable("SELECT  Users.Name FROM Users where " & StrUser, conReg, Nothing)

                If dt1.Rows.Count Then dtp.Rows(i)("UserName") = dt1.Rows(0)(0)
            Next

            ' The parameter names here must match those the rdlc file expects; StrCourse takes the
            ' course combo text directly, whatever is selected.
            pHash.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            pHash.Add("StrPlace", gSchoolPlace)
            pHash.Add("StrCourse", cboCourse.Text)
            pHash.Add("StrDivision", StrDivision)
            pHash.Add("StrPart", StrPart)
            pHash.Add("StrSubject", StrSubject)
            pHash.Add("StrOptionSubject", StrOptionSubject)
            pHash.Add("StrTool", StrTool)
            pHash.Add("StrTable", StrTable)

            ' Binds dtp under the dataset name dsAllotmentReport to the rdlcAllotmentReport
            ' layout, then reveals the viewer.
            Call ViewRpt(rvAllotment, dtp, "dsAllotmentReport", "rdlcAllotmentReport.rdlc", pHash)
            rvAllotment.Visible = True
        Else
            rvAllotment.Visible = False

            uMsgE("No Data For Specified Condition")
        End If
    End Sub

    ''' <summary>
    ''' The cursor is reset on both the success and failure paths, so an error during init never
    ''' leaves the wait cursor showing.
    ''' </summary>
    Private Sub frmAllotmentReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Cursor = Cursors.WaitCursor

            Call init()

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default

            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' The cascade runs only while the course combo itself is the active control, so
            ' changes that occur during other refills or before the form has focus are ignored.
            If IsNothing(ActiveControl) Then Exit Sub
            If Not ActiveControl.Name = cboCourse.Name Then Exit Sub

            ' Refills every dependent combo in the same order as initCombo, then hides the
            ' now-outdated report.
            If cboCourse.SelectedValue <> Nothing Then
                Call fillDivision()
                Call fillPart()
                Call fillSubject()
                Call fillUser()
                rvAllotment.Visible = False
                cboCourse.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            ' A division change refills parts, subjects and users but leaves the course list
            ' untouched.
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = cboDivision.Name AndAlso cboDivision.SelectedValue <> Nothing Then
                Call fillPart()
                Call fillSubject()
                Call fillUser()
                rvAllotment.Visible = False
                cboDivision.Focus()
            End If

            ' The viewer is hidden on every division change, including ones that skip the refill.
            rvAllotment.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            ' A part change refills only subjects; the user list keeps its earlier contents.
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = cboPart.Name AndAlso cboPart.SelectedValue <> Nothing Then
                Call fillSubject()
                cboPart.Focus()
            End If

            rvAllotment.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = cboPart.Name AndAlso cboPart.SelectedValue <> Nothing Then
                Call fillUser()
                cboSubject.Focus()
            End If

            ' Any subject change hides the current report so it cannot be read as matching the new
            ' selection.
            rvAllotment.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboUser_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUser.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = cboPart.Name AndAlso cboPart.SelectedValue <> Nothing Then
                rvAllotment.Visible = False
                cboUser.Focus()
            End If

            ' Changing the user only invalidates the shown report; no other combo depends on it.
            rvAllotment.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            ' The report is built only after validation passes; any error from the queries or the
            ' viewer is routed to errorTrap.
            If CBool(isValidView) Then Call viewReport()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor

            ' Resets every filter to its initial contents and hides the viewer.
            Call refreshForm()

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default

            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor

            Close()

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default

            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        ' Enter moves focus along the filter chain: course, division, part, subject, user, then
        ' the View button.
        If e.KeyValue = Keys.Enter Then cboDivision.Focus()
    End Sub

    Private Sub cboDivision_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then cboPart.Focus()
    End Sub

    Private Sub cboPart_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyValue = Keys.Enter Then cboSubject.Focus()
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then cboUser.Focus()
    End Sub

    Private Sub cboUser_KeyDown(sender As Object, e As KeyEventArgs) Handles cboUser.KeyDown
        If e.KeyValue = Keys.Enter Then btnView.Focus()
    End Sub
End Class
