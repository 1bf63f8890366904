''' <summary>
''' Report form that shows rows of USAUploadMark with UploadStatus "Y" through an RDLC report
''' viewer, filtered by course, division, term, subject, trial and user. The five filter combos
''' cascade in that order. Each get...Id method turns a selection into a comma-separated id list in
''' the combo's Tag, and each lower combo's fill splices the Tags above it into IN clauses. All five
''' handlers treat -9999 as All, and -9998 as opening a checkbox panel whose ticked ids are saved in
''' dsCustom and the custom...Id fields. btnView rebuilds every Tag, then viewReport merges,
''' filters, orders and numbers the rows for the report.
''' </summary>
Public Class frmOnlineMarkEntryUploadRpt
#Region "Declaration"
    Dim strQry As String
    ''' <summary>
    ''' Ids of the ticked list items as collected by customOKk; the declaration gives 101 slots (0
    ''' to 100), and only the first index entries are meaningful.
    ''' </summary>
    Dim strarray(100) As Integer
    Dim cntArray(1) As Integer
    Dim txtVl As Integer
    Dim cntCont As Integer
    Dim membCnt As Integer
    Dim rowchecknum As Integer
    ''' <summary>
    ''' Count of ticked ids that customOKk placed in strarray; customAdd joins exactly this many
    ''' entries, and btnCustomOK treats zero as nothing ticked.
    ''' </summary>
    Dim index As Integer
    Dim contn1 As Integer
    Dim index1 As Integer
#End Region
#Region "Custom"
    ''' <summary>
    ''' Holds one table, created by customok, with Name, Condition and Id columns: one row per combo
    ''' whose custom selection is saved, keyed by a clscustomarray value in Name, with Id holding
    ''' the comma-joined ids.
    ''' </summary>
    Private dsCustom As New DataSet
    ''' <summary>
    ''' Comma-joined ids saved by customAdd for the (Custom...) choice of each combo; the matching
    ''' get...Id method copies them into the Tag when that combo's value is -9998.
    ''' </summary>
    Private customCourseId As String
    Private customDivId As String
    Private customTrialId As String
    Private customTermId As String
    Private customSubjectId As String
    ''' <summary>
    ''' Ids split from a saved Id string in listCheck and used to pre-tick list items; the handlers
    ''' clear its contents when a specific value is chosen.
    ''' </summary>
    Dim arrayId As Array
    ''' <summary>
    ''' Combo whose custom panel is open; each SelectedIndexChanged handler sets it before the panel
    ''' is shown, and showSelectCustom and the panel's buttons read it.
    ''' </summary>
    Dim ctrl As ComboBox
    ''' <summary>
    ''' Set to 1 while lstCustom_ItemCheck changes chkCustomSelectAll, so that its CheckedChanged
    ''' handler does not push the change back onto every list item.
    ''' </summary>
    Dim chkLod As Integer
    ''' <summary>
    ''' The clscustomarray value the open custom panel belongs to; customAdd and the panel buttons
    ''' branch on it.
    ''' </summary>
    Dim cmbString As String
    Dim cmbsubString As String
    ''' <summary>
    ''' Supplies the Course, Division, Term, Subject, Trial and Assessment keys that name rows in
    ''' dsCustom.
    ''' </summary>
    Dim clscustomarray As New clsCustomArray
#End Region
#Region "Form"
    ''' <summary>
    ''' Order matters here. customok must create dsCustom's table before refreshForm, whose
    ''' contentDelete calls read dsCustom.Tables(0). listLoad sets up the list columns before any
    ''' combo can open the panel.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call customok()
        Call listLoad()
        Call refreshForm()
    End Sub

    Private Sub initForm()
        Call showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Returns the form to its start state: hides the report and the custom panel, enables every
    ''' filter, drops all saved custom rows and refills all combos.
    ''' </summary>
    Private Sub refreshForm()
        rvUploadRpt.Visible = False
        chkCustomSelectAll.Visible = False
        chkCustomSelectAll.Checked = False
        PnlCustom.Visible = False
        ' Passing True with the filters and btnView undoes any disabling left behind by an open
        ' custom panel.
        Call uEnableControls(True, cboCourse, cboDivision, cboTerm, cboTrial, cboSubject, cboUser, btnView)
        chkCustomSelectAll.Checked = False
        Call contentDelete(clscustomarray.Course)
        Call contentDelete(clscustomarray.Division)
        Call contentDelete(clscustomarray.Assessment)
        Call contentDelete(clscustomarray.Trial)
        Call contentDelete(clscustomarray.Subject)
        Call contentDelete(clscustomarray.Term)
        Call initCombo()
        cboCourse.Focus()
    End Sub

#End Region
#Region "Combo"
    ''' <summary>
    ''' The fills run top-down because each one reads the Tags of the combos above it. The get...Id
    ''' calls inside the fills rebuild those Tags from the current selections.
    ''' </summary>
    Private Sub initCombo()
        Call fillCourse()
        Call fillDivision()
        Call fillTerm()
        Call fillSubject()
        Call fillTrial()
        Call fillUser()
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, True, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    ''' <summary>
    ''' Lists the divisions of the courses in cboCourse.Tag, ordered by course order and then
    ''' division order, and puts All and (Custom...) rows on top of the result.
    ''' </summary>
    Private Sub fillDivision()
        Call getCourseId()
        cboDivision.DataSource = Nothing
        ' In VB an empty Tag compares equal to Nothing, so with no course ids the else branch
        ' binds an empty list through a 1=2 query.
        If cboCourse.Tag <> Nothing Then
            strQry = "SELECT Divisions.DivisionID as Id , Divisions.Description AS DDD
                    FROM Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)
                    WHERE (((Courses.CourseID) In (" & cboCourse.Tag & ")))
                    ORDER BY Courses.CourseOrder, Divisions.SlOrder"
            Dim dtClass As DataTable = getDataTable(strQry, conSchool, Nothing)
            Dim drRow As DataRow
            drRow = dtClass.NewRow
            drRow(0) = -9998
            drRow(1) = "(Custom...)"
            Dim drRow1 As DataRow
            drRow1 = dtClass.NewRow
            drRow1(0) = -9999
            drRow1(1) = "All"
            ' Both rows are inserted at index 0, and the second insert pushes the first one down.
            ' The final order is All (-9999) at index 0 and (Custom...) (-9998) at index 1, which
            ' listCheck and the get...Id loops rely on.
            dtClass.Rows.InsertAt(drRow, 0)
            dtClass.Rows.InsertAt(drRow1, 0)
            cboDivision.DataSource = dtClass
            cboDivision.ValueMember = "Id"
            cboDivision.DisplayMember = "DDD"
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists distinct terms that have trials for subjects of the chosen courses, restricted to the
    ''' chosen divisions, ordered by TermOrder. If either Tag is empty, it binds an empty list
    ''' instead.
    ''' </summary>
    Private Sub fillTerm()
        Call getCourseId()
        Call getDivisionId()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.Tag <> Nothing And cboDivision.Tag <> Nothing Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "(Courses INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID) Where (((USACoursePart.CourseId) IN (" & cboCourse.Tag & ")) AND ((Divisions.DivisionID) In (" & cboDivision.Tag & ")))", cboTerm, conSchool, True, True, False, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists course subjects that have at least one trial, for the chosen courses and divisions,
    ''' sorted by part order and then subject order, with All and (Custom...) rows on top.
    ''' </summary>
    Private Sub fillSubject()
        Call getCourseId()
        Call getDivisionId()
        cboSubject.DataSource = Nothing
        ' The list is filled only when course or division holds one specific value. If both are
        ' All or (Custom...), the else branch binds an empty list even though their Tags hold ids.
        ' Example: Course = All with Division = 5 still fills, because the division half is true.
        If (cboCourse.Tag <> Nothing And cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> -9998) Or _
            (cboDivision.Tag <> Nothing And cboDivision.SelectedValue <> -9999 And cboDivision.SelectedValue <> -9998) Then
            strQry = "SELECT Distinct USACourseSubject.CourseSubjectId as Id, USASubjectMaster.SubjectName as DDD,USAPartMaster.PartOrder, USACourseSubject.SlOrder
                        FROM  (Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN (USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON Courses.CourseId = USACoursePart.CourseId
                        WHERE (((USACourseSubject.CourseSubjectId) In (SELECT USACourseSubjectAssessment.CourseSubjectId From USACourseSubjectAssessment INNER Join USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) AND ((USACoursePart.CourseId) In (" & cboCourse.Tag & ")) AND (([Divisions].[DivisionID]) In (" & cboDivision.Tag & ")))"
            Dim dtClass As DataTable = getDataTable(strQry, conSchool, Nothing)
            ' The sort is applied to the DataTable after the query; ToTable returns a new table in
            ' that order, and the step is skipped when there are no rows.
            If dtClass.Rows.Count > 0 Then
                dtClass.DefaultView.Sort = "PartOrder ASC,SlOrder ASC"
                dtClass = dtClass.DefaultView.ToTable
            End If
            Dim drRow As DataRow
            drRow = dtClass.NewRow
            drRow(0) = -9998
            drRow(1) = "(Custom...)"
            Dim drRow1 As DataRow
            drRow1 = dtClass.NewRow
            drRow1(0) = -9999
            drRow1(1) = "All"
            dtClass.Rows.InsertAt(drRow, 0)
            dtClass.Rows.InsertAt(drRow1, 0)
            cboSubject.DataSource = dtClass
            cboSubject.ValueMember = "Id"
            cboSubject.DisplayMember = "DDD"
        Else
            ' Fallback when neither course nor division has a specific value: the 1=2 condition
            ' leaves the subject combo with no rows from the database.
            ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists distinct trials for the chosen courses, divisions and terms, narrowed to the chosen
    ''' subjects when cboSubject.Tag is not empty. All four Tags are rebuilt first so the query uses
    ''' the current selections.
    ''' </summary>
    Private Sub fillTrial()
        Call getCourseId()
        Call getDivisionId()
        Call getTermId()
        Call getSubjectId()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        If cboCourse.Tag <> Nothing And cboDivision.Tag <> Nothing And cboTerm.Tag <> Nothing Then
            If cboSubject.Tag <> Nothing Then
                ' Here the subject ids in cboSubject.Tag narrow the trials; the else branch runs
                ' the same query without that condition.
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "(Courses INNER JOIN (USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID) WHERE (((USACoursePart.CourseId) In (" & cboCourse.Tag & ")) AND ((USACourseSubjectTrial.TermId) In (" & cboTerm.Tag & ")) AND ((USACourseSubject.CourseSubjectId) In (" & cboSubject.Tag & ")) AND ((Divisions.DivisionID) In (" & cboDivision.Tag & ")))", cboTrial, conSchool, True, True, False, False, False, 2, "Asc", "", Nothing)
            Else
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "(Courses INNER JOIN (USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID) WHERE (((USACoursePart.CourseId) In (" & cboCourse.Tag & ")) AND ((USACourseSubjectTrial.TermId) In (" & cboTerm.Tag & ")) AND ((Divisions.DivisionID) In (" & cboDivision.Tag & ")))", cboTrial, conSchool, True, True, False, False, False, 2, "Asc", "", Nothing)
            End If
        Else
            ' Without course, division and term ids, the trial combo is bound through a 1=2 query
            ' and stays empty.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Fills the user combo with users assigned in USAUserPower or USAUserPowerSubSubject for the
    ''' chosen divisions and subjects, taking names from Users on conReg. It reads the existing Tags
    ''' without rebuilding them, so callers must run the get...Id methods first.
    ''' </summary>
    Private Sub fillUser()
        Dim strO As String
        Dim strT As String
        Dim dtClass As DataTable
        Dim chkstr As String
        cboUser.DataSource = Nothing
        ' strO filters USAUserPower and strT filters USAUserPowerSubSubject. Each starts as 1=1 so
        ' every optional filter can be appended with And.
        strO = "1=1"
        strT = "1=1"
        chkstr = ""
        ' Course is not used here; the user list follows only the division and subject Tags.
        If cboDivision.Tag <> Nothing Then
            strO = strO & " And USAUserPower.DivisionID In (" & cboDivision.Tag & ")"
            strT = strT & " And USAUserPowerSubSubject.DivisionID In (" & cboDivision.Tag & ")"
        End If
        If cboSubject.Tag <> Nothing Then
            strO = strO & " And USAUserPower.CourseSubjectId In (" & cboSubject.Tag & ")"
            strT = strT & " And USAUserPowerSubSubject.CourseSubjectId In (" & cboSubject.Tag & ")"
        End If
        ' UNION ALL keeps repeated ids, so one user can appear more than once in chkstr; the IN
        ' list below accepts repeats.
        strQry = "SELECT DISTINCT USAUserPower.UserId
                    FROM USAUserPower
                    WHERE " & strO & "UNION ALL
                    SELECT DISTINCT USAUserPowerSubSubject.UserId
                    FROM USAUserPowerSubSubject
                    WHERE " & strT
        dtClass = getDataTable(strQry, conSchool, Nothing)
        If dtClass.Rows.Count <> 0 Then
            ' Joins the ids with commas and adds none after the last. Example: rows 5, 9, 5 give
            ' "5,9,5".
            For rCnt As Integer = 0 To dtClass.Rows.Count - 1
                chkstr = chkstr + dtClass.Rows(rCnt).Item("UserId").ToString
                If rCnt < dtClass.Rows.Count - 1 Then
                    chkstr = chkstr + ","
                Else
                    chkstr = chkstr + String.Empty
                End If
            Next
        End If
        ' With no assigned users chkstr stays empty, and the combo is bound through a 1=2 query,
        ' so it stays empty instead of listing every user.
        If chkstr = "" Then
            Call ucboFillBySort("UserID", "Name", "Users where 1=2", cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
        Else
            Call ucboFillBySort("UserID", "Name", "Users where UserID IN(" + chkstr + ")", cboUser, conReg, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

#End Region
#Region "Report"
    ''' <summary>
    ''' Builds the report data in stages. First main-subject uploads are fetched, then sub-subject
    ''' uploads are appended to the same table. Rows are then kept only if they match a user
    ''' assignment, and user names, order values, a sort and serial numbers are added. It reads the
    ''' five combo Tags and cboUser.SelectedValue, which is why btnView rebuilds the Tags before
    ''' calling it.
    ''' </summary>
    Private Sub viewReport()
        Dim strO As String
        Dim strT As String
        Dim strR As String
        Dim strU As String
        Dim i As Integer
        Dim toolCnt As Integer = 0
        Dim optSCnt As Integer = 0
        Dim subSCnt As Integer = 0
        Dim dtOSTU As New DataTable
        Dim dtOnly As New DataTable
        Dim dtSubS As New DataTable
        Dim dtToolSub As New DataTable
        Dim dtToolOnly As New DataTable
        Dim dtAllOptional As New DataTable
        Dim arrparameters As New Hashtable
        Dim dtTemp As New DataTable
        Dim drRow() As DataRow
        ' Each filter string starts with a true condition so optional clauses can be appended.
        ' strO and strT begin with And because they follow the fixed WHERE conditions of their
        ' queries.
        strO = "And 1=1"
        strT = "And 1=1"
        strR = " 1=1"
        strU = " 1=1"
        If cboSubject.Tag <> Nothing Then
            strO = strO + " And ((USAUploadMark.CourseSubjectId) In (" & cboSubject.Tag & "))"
        End If
        If cboTerm.Tag <> Nothing Then
            strO = strO + " And ((USAUploadMark.TermId) In (" & cboTerm.Tag & "))"
        End If
        If cboDivision.Tag <> Nothing Then
            strO = strO + " And ((USAUploadMark.DivisionId) In (" & cboDivision.Tag & "))"
        End If
        If cboTrial.Tag <> Nothing Then
            strO = strO + " And ((USAUploadMark.TrialId) In (" & cboTrial.Tag & "))"
        End If
        ' Any value other than -9999 limits the rows to that assigned user id.
        If cboUser.SelectedValue <> -9999 Then
            strO = strO & " And USAUserPower.UserId= " & cboUser.SelectedValue
        End If
        ' Main-subject uploads are rows with UploadStatus "Y" and no SubSubjectId, joined to
        ' USAUserPower on course subject and division. The Is Not Null test keeps only uploads
        ' that have an assigned user, and SubSubjectId and SubSubject come back as empty strings.
        ' This column order is the layout the sub-subject rows below are added into by position.
        strQry = "SELECT Distinct USAUploadMark.UploadId, USAUploadMark.UserId,USAUserPower.UserId as AllotedUser, USAUploadMark.DivisionId, USAUploadMark.CourseSubjectId, USAUploadMark.SubjectId, USAUploadMark.TermId, USAUploadMark.TrialId, USAUploadMark.UploadStatus, USAUploadMark.ToolId,'' as SubSubjectId,'' as SubSubject, USACourseSubject.SlOrder AS SubOrder, USASubjectMaster.SubjectName, USASubjectMaster_1.SubjectName AS OptSub, Courses.Description AS Course, Courses.CourseOrder, Divisions.Description AS DivName, Divisions.SlOrder AS DivOrder, USATermMaster.TermName, USATermMaster.TermOrder, USAToolMaster.ToolName, USATrialMaster.TrialName
                    FROM USATrialMaster RIGHT JOIN (USAToolMaster RIGHT JOIN (USATermMaster RIGHT JOIN (USASubjectMaster INNER JOIN ((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN ((USAUploadMark Left JOIN USAUserPower 
                    ON (USAUploadMark.CourseSubjectId = USAUserPower.CourseSubjectId) AND (USAUploadMark.DivisionId = USAUserPower.DivisionId)) LEFT JOIN USASubjectMaster AS USASubjectMaster_1 ON USAUploadMark.SubjectId = USASubjectMaster_1.SubjectId) ON Divisions.DivisionId = USAUploadMark.DivisionId) INNER JOIN USACourseSubject 
                    ON (USACourseSubject.CourseSubjectId = USAUploadMark.CourseSubjectId) AND (USACoursePart.CoursePartId = USACourseSubject.CoursePartId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USAUploadMark.TermId) ON USAToolMaster.ToolId = USAUploadMark.ToolId) ON USATrialMaster.TrialId = USAUploadMark.TrialId 
                    WHERE ((USAUploadMark.UploadStatus)=""Y"") And USAUserPower.UserID Is Not Null And USAUploadMark.SubSubjectId Is Null " & strO
        dtOnly = getDataTable(strQry, conSchool, Nothing)
        ' The join can return one upload several times, once per matching assignment. The loop
        ' keeps a row only when its UploadId differs from the last kept one, so only back-to-back
        ' repeats go. Example: UploadIds 3, 3, 5, 3 become 3, 5, 3. chkId starts at 0, so a first
        ' row with UploadId 0 is dropped as well.
        If dtOnly.Rows.Count <> 0 Then
            Dim chkId As Integer
            chkId = 0
            dtTemp = dtOnly.Copy
            ' dtTemp keeps every fetched row, while dtOnly keeps its columns, loses its rows and
            ' is refilled from dtTemp.
            dtOnly.Rows.Clear()
            For crow As Integer = 0 To dtTemp.Rows.Count - 1
                If Convert.ToInt32(dtTemp.Rows(crow).Item("UploadId")) <> chkId Then
                    dtOnly.ImportRow(dtTemp.Rows(crow))
                    chkId = dtTemp.Rows(crow).Item("UploadId")
                End If
            Next
        End If

        ' Same filters as strO, except that the user filter is aimed at USAUserPowerSubSubject.
        If cboSubject.Tag <> Nothing Then
            strT = strT + " And ((USAUploadMark.CourseSubjectId) In (" & cboSubject.Tag & "))"
        End If
        If cboTerm.Tag <> Nothing Then
            strT = strT + " And ((USAUploadMark.TermId) In (" & cboTerm.Tag & "))"
        End If
        If cboDivision.Tag <> Nothing Then
            strT = strT + " And ((USAUploadMark.DivisionId) In (" & cboDivision.Tag & "))"
        End If
        If cboTrial.Tag <> Nothing Then
            strT = strT + " And ((USAUploadMark.TrialId) In (" & cboTrial.Tag & "))"
        End If
        If cboUser.SelectedValue <> -9999 Then
            strT = strT & " And USAUserPowerSubSubject.UserId= " & cboUser.SelectedValue
        End If
        ' Sub-subject uploads are rows with a SubSubjectId, joined to USAUserPowerSubSubject on
        ' sub-subject, division and course subject. SubSubject is the sub-subject's name, taken
        ' from the second SubjectMaster alias.
        strQry = "SELECT DISTINCT USAUploadMark.UploadId,USAUploadMark.UserId,USAUserPowerSubSubject.UserId as AllotedUser, USAUploadMark.DivisionId, USAUploadMark.CourseSubjectId, USAUploadMark.SubjectId, USAUploadMark.TermId, USAUploadMark.TrialId, USAUploadMark.UploadStatus, USAUploadMark.ToolId, USAUploadMark.SubSubjectId, USACourseSubject.SlOrder AS SubOrder, USASubjectMaster.SubjectName, USASubjectMaster_1.SubjectName AS SubSubject, Courses.Description AS Course, Courses.CourseOrder, Divisions.Description AS DivName, Divisions.SlOrder AS DivOrder, USATermMaster.TermName, USATermMaster.TermOrder, USAToolMaster.ToolName, USATrialMaster.TrialName
                   FROM USATrialMaster RIGHT JOIN (USAToolMaster RIGHT JOIN (USATermMaster RIGHT JOIN (USASubjectMaster AS USASubjectMaster_1 INNER JOIN ((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN (USAUploadMark INNER JOIN USAUserPowerSubSubject ON (USAUploadMark.SubSubjectId = USAUserPowerSubSubject.SubjectId) AND (USAUploadMark.DivisionId = USAUserPowerSubSubject.DivisionId) AND (USAUploadMark.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId)) ON Divisions.DivisionId = USAUploadMark.DivisionId) INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON (USACourseSubject.CourseSubjectId = USAUploadMark.CourseSubjectId) AND (USACoursePart.CoursePartId = USACourseSubject.CoursePartId)) ON USASubjectMaster_1.SubjectId = USAUploadMark.SubSubjectId) ON USATermMaster.TermId = USAUploadMark.TermId) ON USAToolMaster.ToolId = USAUploadMark.ToolId) ON USATrialMaster.TrialId = USAUploadMark.TrialId
                   WHERE ((USAUploadMark.UploadStatus)=""Y"") AND ((USAUploadMark.SubSubjectId) Is Not Null) And USAUserPowerSubSubject.UserID Is Not Null " & strT
        dtSubS = getDataTable(strQry, conSchool, Nothing)
        If dtSubS.Rows.Count > 0 Then
            For crow As Integer = 0 To dtSubS.Rows.Count - 1
                ' Values are added by position into the columns of the first query, so this list
                ' must keep that column order. SubjectId, ToolId, OptSub and ToolName are DBNull
                ' for sub-subject rows, and the filter below branches on OptSub and ToolId being
                ' null.
                dtOnly.Rows.Add(dtSubS.Rows(crow).Item("UploadId"), dtSubS.Rows(crow).Item("UserId"), dtSubS.Rows(crow).Item("AllotedUser"), dtSubS.Rows(crow).Item("DivisionId"), dtSubS.Rows(crow).Item("CourseSubjectId"), DBNull.Value, dtSubS.Rows(crow).Item("TermId"), dtSubS.Rows(crow).Item("TrialId"), dtSubS.Rows(crow).Item("UploadStatus"), DBNull.Value, dtSubS.Rows(crow).Item("SubSubjectId"), dtSubS.Rows(crow).Item("SubSubject"), dtSubS.Rows(crow).Item("SubOrder"), dtSubS.Rows(crow).Item("SubjectName"), DBNull.Value, dtSubS.Rows(crow).Item("Course"), dtSubS.Rows(crow).Item("CourseOrder"), dtSubS.Rows(crow).Item("DivName"), dtSubS.Rows(crow).Item("DivOrder"), dtSubS.Rows(crow).Item("TermName"), dtSubS.Rows(crow).Item("TermOrder"), DBNull.Value, dtSubS.Rows(crow).Item("TrialName"))
            Next
        End If
        ' These four columns are added without a type and filled later: UserName from conReg, and
        ' the three order columns from the trial, tool and sub-subject setup tables.
        dtOnly.Columns.Add("UserName")
        dtOnly.Columns.Add("TrialOrder")
        dtOnly.Columns.Add("SubSubjectOrder")
        dtOnly.Columns.Add("ToolOrder")
        ' An upload with no stored UserId takes the assigned user's id, so the name lookup and the
        ' numbering below work from the assigned user.
        For rowCnt As Integer = 0 To dtOnly.Rows.Count - 1
            If IsDBNull(dtOnly.Rows(rowCnt).Item("UserId")) = True Then
                dtOnly.Rows(rowCnt).Item("UserId") = dtOnly.Rows(rowCnt).Item("AllotedUser").ToString()
            End If
        Next
        ' Assignment filter for main-subject rows: strR limits USAUserPower rows by division,
        ' subject and user.
        If dtOnly.Rows.Count > 0 Then
            If cboDivision.Tag <> Nothing Then
                strR = strR + " AND USAUserPower.DivisionId In (" & cboDivision.Tag & ") "
            End If
            If cboSubject.Tag <> Nothing Then
                strR = strR + " And USACourseSubject.CourseSubjectId  In (" & cboSubject.Tag & ") "
            End If
            If cboUser.SelectedValue <> -9999 Then
                strR = strR & " And USAUserPower.UserId= " & cboUser.SelectedValue
            End If
            ' Joins each assignment to its division, part, subject and, by RIGHT JOIN, tool.
            ' OptionalSubID is the assignment's own SubjectId column.
            strQry = "SELECT USAUserPower.UserId, Divisions.CourseID, USAUserPower.DivisionId, Divisions.Description AS Divisions, USACoursePart.PartId, USAPartMaster.PartName AS Parts, USASubjectMaster.SubjectName, USACourseSubject.SubjectId, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder, USAUserPower.SubjectId AS OptionalSubID, USASubjectMaster.SubjectStatus, USAToolMaster.ToolId, USAToolMaster.ToolName,Divisions.SlOrder as DivOrder, Courses.CourseOrder
                  FROM USAToolMaster RIGHT JOIN (USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN (((Courses RIGHT JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (Divisions INNER JOIN USAUserPower ON Divisions.DivisionId = USAUserPower.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USAToolMaster.ToolId = USAUserPower.ToolId
                  WHERE ( " & strR & " )
                  ORDER BY Courses.CourseOrder, Divisions.SlOrder,Divisions.Description, USACourseSubject.SlOrder, USAUserPower.SubjectId, USAToolMaster.ToolName"
            dtOSTU = getDataTable(strQry, conSchool, Nothing)
            ' When assignments are found, dtOnly is emptied and refilled only with rows that match
            ' one. dtToolSub and dtToolOnly keep the full set for this pass and the sub-subject
            ' pass. With no assignments found, dtOnly keeps all its rows.
            If dtOSTU.Rows.Count > 0 Then
                dtToolSub = dtOnly.Copy
                dtToolOnly = dtOnly.Copy
                dtOnly.Rows.Clear()
                For crow As Integer = 0 To dtToolSub.Rows.Count - 1
                    ' The four branches cover every combination of OptSub and ToolId being null,
                    ' so drRow is always set. A row must match user, division and course subject.
                    ' It must also match on SubjectId against OptionalSubID when OptSub is
                    ' present, and on ToolId when a tool is present. Example: OptSub null with
                    ' ToolId 4 matches on UserId, DivisionId, CourseSubjectId and ToolId = 4.
                    If IsDBNull(dtToolSub.Rows(crow).Item("OptSub")) = False And IsDBNull(dtToolSub.Rows(crow).Item("ToolId")) = False Then
                        drRow = dtOSTU.Select("UserId = " & dtToolSub.Rows(crow).Item("UserId") & " And DivisionId = " & dtToolSub.Rows(crow).Item("DivisionId") & " And CourseSubjectId = " & dtToolSub.Rows(crow).Item("CourseSubjectId") & " And OptionalSubID = " & dtToolSub.Rows(crow).Item("SubjectId") & " And ToolId = " & dtToolSub.Rows(crow).Item("ToolId"))
                    ElseIf IsDBNull(dtToolSub.Rows(crow).Item("OptSub")) = True And IsDBNull(dtToolSub.Rows(crow).Item("ToolId")) = False Then
                        drRow = dtOSTU.Select("UserId = " & dtToolSub.Rows(crow).Item("UserId") & " And DivisionId = " & dtToolSub.Rows(crow).Item("DivisionId") & " And CourseSubjectId = " & dtToolSub.Rows(crow).Item("CourseSubjectId") & " And ToolId = " & dtToolSub.Rows(crow).Item("ToolId"))
                    ElseIf IsDBNull(dtToolSub.Rows(crow).Item("OptSub")) = False And IsDBNull(dtToolSub.Rows(crow).Item("ToolId")) = True Then
                        drRow = dtOSTU.Select("UserId = " & dtToolSub.Rows(crow).Item("UserId") & " And DivisionId = " & dtToolSub.Rows(crow).Item("DivisionId") & " And CourseSubjectId = " & dtToolSub.Rows(crow).Item("CourseSubjectId") & " And OptionalSubID = " & dtToolSub.Rows(crow).Item("SubjectId"))
                    ElseIf IsDBNull(dtToolSub.Rows(crow).Item("OptSub")) = True And IsDBNull(dtToolSub.Rows(crow).Item("ToolId")) = True Then
                        drRow = dtOSTU.Select("UserId = " & dtToolSub.Rows(crow).Item("UserId") & " And DivisionId = " & dtToolSub.Rows(crow).Item("DivisionId") & " And CourseSubjectId = " & dtToolSub.Rows(crow).Item("CourseSubjectId"))
                    End If
                    ' One matching assignment is enough; ImportRow copies the row into dtOnly.
                    If drRow.Count > 0 Then
                        dtOnly.ImportRow(dtToolSub.Rows(crow))
                    End If
                Next
            End If
            ' Second pass for sub-subject rows: strU limits USAUserPowerSubSubject rows in the
            ' same way, and the query returns each assignment with its SubSubjectId.
            If cboDivision.Tag <> Nothing Then
                strU = strU + " AND USAUserPowerSubSubject.DivisionId In (" & cboDivision.Tag & ") "
            End If
            If cboSubject.Tag <> Nothing Then
                strU = strU + " And USACourseSubject.CourseSubjectId  In (" & cboSubject.Tag & ") "
            End If
            If cboUser.SelectedValue <> -9999 Then
                strU = strU & " And USAUserPowerSubSubject.UserId= " & cboUser.SelectedValue
            End If
            strQry = "SELECT DISTINCT  USAUserPowerSubSubject.UserId,Divisions.DivisionId, Divisions.CourseID, Divisions.Description AS Divisions, USACoursePart.PartId, USAPartMaster.PartName AS Parts, USASubjectMaster.SubjectName, USACourseSubject.SubjectId, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder, USASubjectMaster.SubjectStatus, Divisions.SlOrder AS DivOrder, Courses.CourseOrder, USASubjectMaster_1.SubjectName as SubSubject, USASubjectMaster_1.SubjectId as SubSubjectId
                        FROM USASubjectMaster INNER JOIN (USAPartMaster INNER JOIN (((Courses RIGHT JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (Divisions INNER JOIN (USAUserPowerSubSubject LEFT JOIN USASubjectMaster AS USASubjectMaster_1 ON USAUserPowerSubSubject.SubjectId = USASubjectMaster_1.SubjectId) ON Divisions.DivisionId = USAUserPowerSubSubject.DivisionId) ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId) ON USAPartMaster.PartId = USACoursePart.PartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
                        WHERE (" & strU & ")
                        ORDER BY Courses.CourseOrder, Divisions.SlOrder, Divisions.Description, USACourseSubject.SlOrder"
            dtOSTU = getDataTable(strQry, conSchool, Nothing)
            If dtOSTU.Rows.Count > 0 Then
                ' Only rows whose SubSubjectId is neither DBNull nor empty after uNullStr are
                ' checked; main-subject rows hold an empty string there.
                For rCnt As Integer = 0 To dtToolOnly.Rows.Count - 1
                    If IsDBNull(dtToolOnly.Rows(rCnt).Item("SubSubjectId")) = False Then
                        If uNullStr(dtToolOnly.Rows(rCnt).Item("SubSubjectId")) <> "" Then
                            ' A match on user, division, course subject and sub-subject imports
                            ' the row from the untouched copy into dtOnly.
                            drRow = dtOSTU.Select("UserId = " & dtToolOnly.Rows(rCnt).Item("UserId") & " And DivisionId = " & dtToolOnly.Rows(rCnt).Item("DivisionId") & " And CourseSubjectId = " & dtToolOnly.Rows(rCnt).Item("CourseSubjectId") & " And SubSubjectId = " & dtToolOnly.Rows(rCnt).Item("SubSubjectId"))
                            If drRow.Count > 0 Then
                                dtOnly.ImportRow(dtToolOnly.Rows(rCnt))
                            End If
                        End If
                    End If
                Next
            End If
        End If
        ' Counts the rows that have a tool, an optional subject and a sub-subject, for the report
        ' flags. It also runs one Users query per row on conReg to fill UserName. A row whose user
        ' id has no Users record keeps a null UserName.
        If dtOnly.Rows.Count <> 0 Then
            For rowCnt As Integer = 0 To dtOnly.Rows.Count - 1
                If IsDBNull(dtOnly.Rows(rowCnt).Item("ToolId")) = False Then
                    toolCnt = toolCnt + 1
                End If
                If IsDBNull(dtOnly.Rows(rowCnt).Item("OptSub")) = False Then
                    optSCnt = optSCnt + 1
                End If
                If IsDBNull(dtOnly.Rows(rowCnt).Item("SubSubjectId")) = False Then
                    If uNullStr(dtOnly.Rows(rowCnt).Item("SubSubjectId")) <> "" Then
                        subSCnt = subSCnt + 1
                    End If
                End If
                i = dtOnly.Rows(rowCnt).Item("UserId")
                strO = "Users.UserID= " & i
                strQry = "SELECT  Users.Name FROM Users where " & strO
                dtAllOptional = getDataTable(strQry, conReg, Nothing)
                If dtAllOptional.Rows.Count <> 0 Then
                    dtOnly.Rows(rowCnt).Item("UserName") = dtAllOptional.Rows(0).Item(0)
                End If
            Next
            ' Loads trial and tool setup once: one row per course subject, term, trial and,
            ' through the LEFT JOIN, tool, with TrialOrder and ToolOrder. Each report row is then
            ' matched against this table in memory.
            strQry = "SELECT USACourseSubject.CourseSubjectId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.TrialOrder, USACourseSubjectTrialTool.ToolId, USACourseSubjectTrialTool.ToolOrder
                            FROM ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial 
                            ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) LEFT JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId"
            dtAllOptional = getDataTable(strQry, conSchool, Nothing)
            If dtAllOptional.Rows.Count <> 0 Then
                For rowCicn As Integer = 0 To dtOnly.Rows.Count - 1
                    ' A row without a tool takes TrialOrder from the first matching trial. A row
                    ' with a tool must also match ToolId and takes both TrialOrder and ToolOrder.
                    ' With no match, the order columns stay null.
                    If IsDBNull(dtOnly.Rows(rowCicn).Item("ToolId")) = True Then
                        drRow = dtAllOptional.Select("CourseSubjectId = " & dtOnly.Rows(rowCicn).Item("CourseSubjectId") & " And TermId = " & dtOnly.Rows(rowCicn).Item("TermId") & " And TrialId = " & dtOnly.Rows(rowCicn).Item("TrialId"))
                        If drRow.Count > 0 Then
                            dtOnly.Rows(rowCicn).Item("TrialOrder") = drRow(0).Item("TrialOrder")
                        End If
                    Else
                        drRow = dtAllOptional.Select("CourseSubjectId = " & dtOnly.Rows(rowCicn).Item("CourseSubjectId") & " And TermId = " & dtOnly.Rows(rowCicn).Item("TermId") & " And TrialId = " & dtOnly.Rows(rowCicn).Item("TrialId") & " And ToolId = " & dtOnly.Rows(rowCicn).Item("ToolId"))
                        If drRow.Count > 0 Then
                            dtOnly.Rows(rowCicn).Item("TrialOrder") = drRow(0).Item("TrialOrder")
                            dtOnly.Rows(rowCicn).Item("ToolOrder") = drRow(0).Item("ToolOrder")
                        End If
                    End If
                Next
            End If
            ' Sub-subject setup: SubSubjectOrder for each course subject, term, trial and
            ' sub-subject, also matched in memory.
            strQry = "SELECT USACourseSubject.CourseSubjectId, USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.SubjectId as SubSubjectId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubSubjectTrial.SubSubjectOrder
                        FROM (USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial 
                        INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId"
            dtAllOptional = getDataTable(strQry, conSchool, Nothing)
            If dtAllOptional.Rows.Count <> 0 Then
                For rowCicn As Integer = 0 To dtOnly.Rows.Count - 1
                    If IsDBNull(dtOnly.Rows(rowCicn).Item("SubSubjectId")) = False Then
                        If uNullStr(dtOnly.Rows(rowCicn).Item("SubSubjectId")) <> "" Then
                            ' Only rows with a non-empty SubSubjectId look up an order; all other
                            ' rows keep SubSubjectOrder null.
                            drRow = dtAllOptional.Select("CourseSubjectId = " & dtOnly.Rows(rowCicn).Item("CourseSubjectId") & " And TermId = " & dtOnly.Rows(rowCicn).Item("TermId") & " And TrialId = " & dtOnly.Rows(rowCicn).Item("TrialId") & " And SubSubjectId = " & dtOnly.Rows(rowCicn).Item("SubSubjectId"))
                            If drRow.Count > 0 Then
                                dtOnly.Rows(rowCicn).Item("SubSubjectOrder") = drRow(0).Item("SubSubjectOrder")
                            End If
                        End If
                    End If
                Next
            End If
            ' Groups rows by user name, then course, division, term, trial, subject, sub-subject,
            ' optional subject and tool, with each order column placed before its name. ToTable
            ' makes the sorted copy the new dtOnly.
            dtOnly.DefaultView.Sort = "UserName ASC,CourseOrder ASC,DivOrder ASC,DivName ASC,TermOrder ASC,TermName ASC,TrialOrder ASC,TrialName ASC,SubOrder ASC,SubjectName ASC,SubSubjectOrder ASC,SubSubject ASC,OptSub ASC,ToolOrder ASC,ToolName ASC"
            dtOnly = dtOnly.DefaultView.ToTable
            ' SlNo numbers users, not rows. It rises by one whenever UserName or UserId differs
            ' from the previous row, and rows of the same user share a number. Example: users
            ' A(1), A(1), B(2) get 1, 1, 2.
            dtOnly.Columns.Add("SlNo")
            If dtOnly.Rows.Count > 0 Then
                Dim iCnt As Integer = 0
                Dim uCnt As Integer = 0
                Dim uname As String = ""
                For rowCicn As Integer = 0 To dtOnly.Rows.Count - 1
                    If IsDBNull(dtOnly.Rows(rowCicn).Item("UserName")) = False Then
                        ' This uses VB's non-short-circuit And. Both the name and the id must
                        ' equal the previous row's for the number to stay the same.
                        If uname = dtOnly.Rows(rowCicn).Item("UserName") And uCnt = dtOnly.Rows(rowCicn).Item("UserId") Then
                            uname = dtOnly.Rows(rowCicn).Item("UserName")
                            uCnt = dtOnly.Rows(rowCicn).Item("UserId")
                            dtOnly.Rows(rowCicn).Item("SlNo") = iCnt
                        Else
                            uCnt = dtOnly.Rows(rowCicn).Item("UserId")
                            uname = dtOnly.Rows(rowCicn).Item("UserName")
                            dtOnly.Rows(rowCicn).Item("SlNo") = iCnt + 1
                            iCnt = iCnt + 1
                        End If
                    Else
                        ' A row with no UserName gets 1 and resets the counter to 1, but the
                        ' remembered name and id stay as they were.
                        dtOnly.Rows(rowCicn).Item("SlNo") = 1
                        iCnt = 1
                    End If
                Next
            End If
            ' StrTable chooses the layout: 1 when rows have both optional subjects and
            ' sub-subjects, 2 for optional subjects only, and 3 otherwise, including sub-subjects
            ' only or neither. Example: optSCnt 0 with subSCnt 4 gives 3.
            If optSCnt > 0 And subSCnt > 0 Then
                arrparameters.Add("StrTable", 1)
            ElseIf optSCnt > 0 And subSCnt = 0 Then
                arrparameters.Add("StrTable", 2)
            Else
                arrparameters.Add("StrTable", 3)
            End If
            ' Each of the three flags is 1 when at least one row has that column filled, otherwise
            ' 0.
            If optSCnt > 0 Then
                arrparameters.Add("StrOptSub", 1)
            Else
                arrparameters.Add("StrOptSub", 0)
            End If
            If subSCnt > 0 Then
                arrparameters.Add("StrSubSubject", 1)
            Else
                arrparameters.Add("StrSubSubject", 0)
            End If
            If toolCnt > 0 Then
                arrparameters.Add("StrTool", 1)
            Else
                arrparameters.Add("StrTool", 0)
            End If
            ' School name and place come from global values. Course, division and term are the
            ' combos' displayed texts, so the report shows whichever label is selected, including
            ' All or (Custom...).
            arrparameters.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            arrparameters.Add("StrPlace", gSchoolPlace)
            arrparameters.Add("StrCourse", cboCourse.Text)
            arrparameters.Add("StrDivision", cboDivision.Text)
            arrparameters.Add("StrTerm", cboTerm.Text)
            ' ViewRpt receives the viewer, the finished table, the dataset name, the report file
            ' and the parameter table.
            Call ViewRpt(rvUploadRpt, dtOnly, "dsUploadReport", "rdlcUploadReport.rdlc", arrparameters)
            rvUploadRpt.Visible = True
        Else
            ' Reached when no upload rows are left after the queries and filters.
            rvUploadRpt.Visible = False
            Call uMsgE("No Data For Specified Condition")
        End If
    End Sub

#End Region
#Region "Tag"
    ''' <summary>
    ''' Turns cboCourse's selection into the id list its Tag carries into IN clauses. All joins the
    ''' Id of every item from index 1 onward with ", ". (Custom...) copies customCourseId, and any
    ''' other value gives the selected id alone.
    ''' </summary>
    Private Sub getCourseId()
        cboCourse.Tag = ""
        If cboCourse.SelectedValue = -9999 Then
            For Couct As Integer = 1 To cboCourse.Items.Count - 1 Step 1
                If Couct = 1 Then
                    Dim drvC As System.Data.DataRowView = cboCourse.Items(Couct)
                    cboCourse.Tag = drvC("Id").ToString()
                Else
                    Dim drvC As System.Data.DataRowView = cboCourse.Items(Couct)
                    cboCourse.Tag += ", " & drvC("Id").ToString
                End If
            Next
        ElseIf cboCourse.SelectedValue = -9998 Then
            ' (Custom...) reuses the ids saved by customAdd. If none have been saved yet, the
            ' field is Nothing, and the Tag then counts as empty in the fills.
            cboCourse.Tag = customCourseId
        Else
            cboCourse.Tag = cboCourse.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule as getCourseId. fillDivision orders the items All(-9999),
    ''' (Custom...)(-9998) and then the divisions, so choosing All over divisions 4 and 7 gives
    ''' "-9998, 4, 7".
    ''' </summary>
    Private Sub getDivisionId()
        cboDivision.Tag = ""
        If cboDivision.SelectedValue = -9999 Then
            For Divct As Integer = 1 To cboDivision.Items.Count - 1 Step 1
                If Divct = 1 Then
                    Dim drvD As System.Data.DataRowView = cboDivision.Items(Divct)
                    cboDivision.Tag = drvD("Id").ToString()
                Else
                    Dim drvD As System.Data.DataRowView = cboDivision.Items(Divct)
                    cboDivision.Tag += ", " & drvD("Id").ToString
                End If
            Next
        ElseIf cboDivision.SelectedValue = -9998 Then
            cboDivision.Tag = customDivId
        Else
            cboDivision.Tag = cboDivision.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule as getCourseId for the term combo, using customTermId for (Custom...).
    ''' </summary>
    Private Sub getTermId()
        cboTerm.Tag = ""
        If cboTerm.SelectedValue = -9999 Then
            For Termct As Integer = 1 To cboTerm.Items.Count - 1 Step 1
                If Termct = 1 Then
                    Dim drvT As System.Data.DataRowView = cboTerm.Items(Termct)
                    cboTerm.Tag = drvT("Id").ToString()
                Else
                    Dim drvT As System.Data.DataRowView = cboTerm.Items(Termct)
                    cboTerm.Tag += ", " & drvT("Id").ToString
                End If
            Next
        ElseIf cboTerm.SelectedValue = -9998 Then
            cboTerm.Tag = customTermId
        Else
            cboTerm.Tag = cboTerm.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule as getCourseId for the subject combo, using customSubjectId for
    ''' (Custom...).
    ''' </summary>
    Private Sub getSubjectId()
        cboSubject.Tag = ""
        If cboSubject.SelectedValue = -9999 Then
            For Subjct As Integer = 1 To cboSubject.Items.Count - 1 Step 1
                If Subjct = 1 Then
                    Dim drvS As System.Data.DataRowView = cboSubject.Items(Subjct)
                    cboSubject.Tag = drvS("Id").ToString()
                Else
                    Dim drvS As System.Data.DataRowView = cboSubject.Items(Subjct)
                    cboSubject.Tag += ", " & drvS("Id").ToString
                End If
            Next
        ElseIf cboSubject.SelectedValue = -9998 Then
            cboSubject.Tag = customSubjectId
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule as getCourseId for the trial combo, using customTrialId for
    ''' (Custom...); only btnView and the trial handler call it.
    ''' </summary>
    Private Sub getTrialId()
        cboTrial.Tag = ""
        If cboTrial.SelectedValue = -9999 Then
            For Trialct As Integer = 1 To cboTrial.Items.Count - 1 Step 1
                If Trialct = 1 Then
                    Dim drvTr As System.Data.DataRowView = cboTrial.Items(Trialct)
                    cboTrial.Tag = drvTr("Id").ToString()
                Else
                    Dim drvTr As System.Data.DataRowView = cboTrial.Items(Trialct)
                    cboTrial.Tag += ", " & drvTr("Id").ToString
                End If
            Next
        ElseIf cboTrial.SelectedValue = -9998 Then
            cboTrial.Tag = customTrialId
        Else
            cboTrial.Tag = cboTrial.SelectedValue
        End If
    End Sub

#End Region
#Region "Custom"
    ''' <summary>
    ''' Collects the id of every ticked list item from the hidden column, SubItems(1), into strarray
    ''' from slot 0, and sets index to their count. strarray is cleared first so that older ids do
    ''' not linger. A 102nd ticked item would run past the array's last slot and throw.
    ''' </summary>
    Private Sub customOKk()
        Array.Clear(strarray, 0, strarray.Length)
        index = 0
        For rowc As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(rowc).Checked = True Then
                ' The text is converted to Integer on assignment, so ids must be numeric text.
                strarray(index) = lstCustom.Items(rowc).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Creates the custom-selection table. dsCustom.Clear only empties rows, and each call adds one
    ''' more table, while the rest of the form reads Tables(0); init calls this once, before
    ''' anything reads the table.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub

    ''' <summary>
    ''' Removes every saved custom row whose Name equals the given key. Delete marks the rows, and
    ''' AcceptChanges at the end commits the removal.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For crow As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(crow).Item("Name") = Name Then
                    dsCustom.Tables(0).Rows(crow).Delete()
                End If
            Next
            dsCustom.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Saves the custom selection for the panel's combo, chosen by cmbString rather than by Name.
    ''' It joins the first index ids of value with plain commas into that combo's custom...Id field,
    ''' builds a "Name IN(...)" condition and appends a row with Name, Condition and the joined ids.
    ''' Example: index 3 with values 4, 7, 9 for divisions gives customDivId "4,7,9".
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value As Integer())
        Dim condString As String
        Dim intpos As Integer
        dsCustom.AcceptChanges()
        If cmbString = clscustomarray.Course Then
            For cnt1 As Integer = 0 To index - 1
                If cnt1 = 0 Then
                    customCourseId = value(cnt1)
                Else
                    customCourseId = customCourseId & "," & value(cnt1)
                End If
            Next
            condString = Name & " IN(" & customCourseId & ") "
        ElseIf cmbString = clscustomarray.Division Then
            For cnt1 As Integer = 0 To index - 1
                If cnt1 = 0 Then
                    customDivId = value(cnt1)
                Else
                    customDivId = customDivId & "," & value(cnt1)
                End If
            Next
            condString = Name & " IN(" & customDivId & ") "
        ElseIf cmbString = clscustomarray.Term Then
            For cnt1 As Integer = 0 To index - 1
                If cnt1 = 0 Then
                    customTermId = value(cnt1)
                Else
                    customTermId = customTermId & "," & value(cnt1)
                End If
            Next
            condString = Name & " IN(" & customTermId & ") "
        ElseIf cmbString = clscustomarray.Subject Then
            For cnt1 As Integer = 0 To index - 1
                If cnt1 = 0 Then
                    customSubjectId = value(cnt1)
                Else
                    customSubjectId = customSubjectId & "," & value(cnt1)
                End If
            Next
            condString = Name & " IN(" & customSubjectId & ") "

        ElseIf cmbString = clscustomarray.Trial Then
            For cnt1 As Integer = 0 To index - 1
                If cnt1 = 0 Then
                    customTrialId = value(cnt1)
                Else
                    customTrialId = customTrialId & "," & value(cnt1)
                End If
            Next
            condString = Name & " IN(" & customTrialId & ") "

        End If
        ' Rows.Add() appends an empty row at position intpos, which is then filled in place.
        intpos = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(intpos).Item("Name") = Name
        dsCustom.Tables(0).Rows(intpos).Item("Condition") = condString
        If cmbString = clscustomarray.Course Then
            dsCustom.Tables(0).Rows(intpos).Item("Id") = customCourseId
        ElseIf cmbString = clscustomarray.Division Then
            dsCustom.Tables(0).Rows(intpos).Item("Id") = customDivId
        ElseIf cmbString = clscustomarray.Term Then
            dsCustom.Tables(0).Rows(intpos).Item("Id") = customTermId
        ElseIf cmbString = clscustomarray.Subject Then
            dsCustom.Tables(0).Rows(intpos).Item("Id") = customSubjectId
        ElseIf cmbString = clscustomarray.Trial Then
            dsCustom.Tables(0).Rows(intpos).Item("Id") = customTrialId
        End If
    End Sub

    ''' <summary>
    ''' Refills lstCustom from the combo's items from index 2 onward, skipping the All and
    ''' (Custom...) rows, with the id in the hidden column and the text in the visible one. It then
    ''' ticks items whose ids appear in the saved row named Name. The five branches run the same
    ''' loop and differ only in which combo they accept.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            For rstcnt As Integer = 2 To cbo.Items.Count - 1
                Dim Lvst As New ListViewItem
                ' A new ListViewItem already has one subitem, its own text. These two become
                ' SubItems(1), the id, and SubItems(2), the name, matching the Select, Id and Name
                ' columns from listLoad.
                Lvst.SubItems.Add(cbo.Items(rstcnt)(0))
                Lvst.SubItems.Add(cbo.Items(rstcnt)(1))
                lstCustom.Items.Add(Lvst)
            Next
        ElseIf cbo.Name = cboDivision.Name Then
            For rstcnt As Integer = 2 To cbo.Items.Count - 1
                Dim Lvst As New ListViewItem
                Lvst.SubItems.Add(cbo.Items(rstcnt)(0))
                Lvst.SubItems.Add(cbo.Items(rstcnt)(1))
                lstCustom.Items.Add(Lvst)
            Next
        ElseIf cbo.Name = cboTerm.Name Then
            For rstcnt As Integer = 2 To cbo.Items.Count - 1
                Dim Lvst As New ListViewItem
                Lvst.SubItems.Add(cbo.Items(rstcnt)(0))
                Lvst.SubItems.Add(cbo.Items(rstcnt)(1))
                lstCustom.Items.Add(Lvst)
            Next
        ElseIf cbo.Name = cboSubject.Name Then
            For rstcnt As Integer = 2 To cbo.Items.Count - 1
                Dim Lvst As New ListViewItem
                Lvst.SubItems.Add(cbo.Items(rstcnt)(0))
                Lvst.SubItems.Add(cbo.Items(rstcnt)(1))
                lstCustom.Items.Add(Lvst)
            Next
        ElseIf cbo.Name = cboTrial.Name Then
            For rstcnt As Integer = 2 To cbo.Items.Count - 1
                Dim Lvst As New ListViewItem
                Lvst.SubItems.Add(cbo.Items(rstcnt)(0))
                Lvst.SubItems.Add(cbo.Items(rstcnt)(1))
                lstCustom.Items.Add(Lvst)
            Next
        End If
        ' If several rows carry the same Name, the ids of the last one win.
        For cnt As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(cnt).Item("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(cnt).Item("Id"), ",")
            End If
        Next
        ' customAdd joined the ids with plain commas, so the split pieces compare exactly with the
        ' id texts. If no row matched, arrayId is still the earlier array with cleared entries,
        ' and it ticks nothing.
        If Not IsNothing(arrayId) Then
            For rcnt As Integer = 0 To arrayId.Length - 1
                For rlist As Integer = 0 To lstCustom.Items.Count - 1
                    If arrayId(rcnt) = lstCustom.Items(rlist).SubItems(1).Text Then
                        lstCustom.Items(rlist).Checked = True
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens the custom panel under the combo and disables the other filters and btnView, so that
    ''' no other selection can change while the panel is open. The branch follows ctrl, which the
    ''' caller sets before this call.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        PnlCustom.Visible = True
        chkCustomSelectAll.Visible = True
        If ctrl.Name = "cboCourse" Then
            uEnableControls(False, cboDivision, cboSubject, cboTerm, cboTrial, cboUser, btnView)
        ElseIf ctrl.Name = "cboDivision" Then
            uEnableControls(False, cboCourse, cboSubject, cboTerm, cboTrial, cboUser, btnView)
        ElseIf ctrl.Name = "cboTerm" Then
            uEnableControls(False, cboCourse, cboSubject, cboDivision, cboTrial, cboUser, btnView)
        ElseIf ctrl.Name = "cboSubject" Then
            uEnableControls(False, cboCourse, cboDivision, cboTerm, cboTrial, cboUser, btnView)
        ElseIf ctrl.Name = "cboTrial" Then
            uEnableControls(False, cboCourse, cboSubject, cboTerm, cboDivision, cboUser, btnView)
        End If
        PnlCustom.Focus()
        ' Adds GroupBox1's position to the combo's, so the panel appears directly below the combo.
        PnlCustom.Location = New Point(cbo.Left + GroupBox1.Left, cbo.Top + cbo.Height + GroupBox1.Top)
        PnlCustom.BringToFront()
    End Sub

    ''' <summary>
    ''' The list has an 18-pixel checkbox column, a zero-width Id column that hides the id, and a
    ''' Name column; customOKk and listCheck read the id from SubItems(1).
    ''' </summary>
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub

#End Region
#Region "ComboEvents"
    ''' <summary>
    ''' Runs init under a wait cursor and resets the cursor on both success and error.
    ''' </summary>
    Private Sub frmOnlineMarkEntryUploadRpt_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            Call init()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The ActiveControl check means the cascade runs only while this combo is the active control.
    ''' Values set in code while another control is active, as in btnCustomOK, do nothing here.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ctrl = cboCourse
                    ' (Custom...) opens the checkbox panel pre-ticked with the saved course ids;
                    ' nothing is refilled until the panel's OK button is pressed.
                    If cboCourse.SelectedValue = -9998 Then
                        chkCustomSelectAll.Checked = False
                        Call listCheck(clscustomarray.Course, cboCourse)
                        Call showSelectCustom(cboCourse)
                        cmbString = clscustomarray.Course
                        cboCourse.Focus()
                    ElseIf cboCourse.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Course)
                        contentDelete(clscustomarray.Division)
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        fillDivision()
                        fillTerm()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboCourse.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Course)
                        contentDelete(clscustomarray.Division)
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getCourseId()
                        fillDivision()
                        fillTerm()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboCourse.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the course handler one level down: a division change clears custom division,
    ''' subject, term and trial rows and refills term, subject, trial and user.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" Then
                    ctrl = cboDivision
                    If cboDivision.SelectedValue = -9998 Then
                        chkCustomSelectAll.Checked = False
                        Call listCheck(clscustomarray.Division, cboDivision)
                        Call showSelectCustom(cboDivision)
                        cmbString = clscustomarray.Division
                        cboDivision.Focus()
                    ElseIf cboDivision.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Division)
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getDivisionId()
                        fillTerm()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboDivision.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Division)
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getDivisionId()
                        fillTerm()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboDivision.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A term change clears custom subject, term and trial rows and refills subject, trial and
    ''' user; the course and division lists stay as they are.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    ctrl = cboTerm
                    If cboTerm.SelectedValue = -9998 Then
                        chkCustomSelectAll.Checked = False
                        Call listCheck(clscustomarray.Term, cboTerm)
                        Call showSelectCustom(cboTerm)
                        cmbString = clscustomarray.Term
                        cboTerm.Focus()
                    ElseIf cboTerm.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getTermId()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboTerm.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Term)
                        contentDelete(clscustomarray.Trial)
                        getTermId()
                        fillSubject()
                        fillTrial()
                        fillUser()
                        cboTerm.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A subject change affects only the trial and user lists below it.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" Then
                    ctrl = cboSubject
                    If cboSubject.SelectedValue = -9998 Then
                        chkCustomSelectAll.Checked = False
                        Call listCheck(clscustomarray.Subject, cboSubject)
                        Call showSelectCustom(cboSubject)
                        cmbString = clscustomarray.Subject
                        cboSubject.Focus()
                    ElseIf cboSubject.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Trial)
                        getSubjectId()
                        fillTrial()
                        fillUser()
                        cboSubject.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Subject)
                        contentDelete(clscustomarray.Trial)
                        getSubjectId()
                        fillTrial()
                        fillUser()
                        cboSubject.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Trial is the last cascading filter, and only the user list depends on it. All Tags are
    ''' rebuilt before fillUser, which reads the division and subject Tags.
    ''' </summary>
    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    ctrl = cboTrial
                    If cboTrial.SelectedValue = -9998 Then
                        chkCustomSelectAll.Checked = False
                        Call listCheck(clscustomarray.Trial, cboTrial)
                        Call showSelectCustom(cboTrial)
                        cmbString = clscustomarray.Trial
                        cboTrial.Focus()
                    ElseIf cboTrial.SelectedValue = -9999 Then
                        contentDelete(clscustomarray.Trial)
                        getCourseId()
                        getDivisionId()
                        getTermId()
                        getSubjectId()
                        getTrialId()
                        fillUser()
                        cboTrial.Focus()
                    Else
                        If Not IsNothing(arrayId) Then
                            Array.Clear(arrayId, 0, arrayId.Length)
                        End If
                        PnlCustom.Visible = False
                        uEnableControls(True, cboCourse, cboTerm, cboDivision, cboTrial, cboUser, cboSubject, btnView)
                        chkCustomSelectAll.Checked = False
                        contentDelete(clscustomarray.Trial)
                        getCourseId()
                        getDivisionId()
                        getTermId()
                        getSubjectId()
                        getTrialId()
                        fillUser()
                        cboTrial.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Hides the report on every user change, whether or not this combo is the active control.
    ''' </summary>
    Private Sub cboUser_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUser.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboUser" Then
                    rvUploadRpt.Visible = False
                    cboUser.Focus()
                End If
            End If
            rvUploadRpt.Visible = False
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The Tags are rebuilt from the current selections right before viewReport, which reads all
    ''' five; errors from any of its queries reach errorTrap.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            Call getCourseId()
            Call getDivisionId()
            Call getTermId()
            Call getSubjectId()
            Call getTrialId()
            Call viewReport()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the whole form under a wait cursor.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Call refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Key value 13 is Enter. Each combo handler below passes focus to the next filter in cascade
    ''' order, ending at btnView.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = 13 Then
            cboDivision.Focus()
        End If
    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = 13 Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = 13 Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = 13 Then
            cboTrial.Focus()
        End If
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        If e.KeyValue = 13 Then
            cboUser.Focus()
        End If
    End Sub

    Private Sub cboUser_KeyDown(sender As Object, e As KeyEventArgs) Handles cboUser.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub

#End Region
#Region "Custom"
    ''' <summary>
    ''' Keeps chkCustomSelectAll in step with the list. ItemCheck fires before the item's state
    ''' changes, so the toggled item is judged by e.NewValue and the others by Checked.
    ''' </summary>
    Private Sub lstCustom_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCustom.ItemCheck
        Try
            For rcnt As Integer = 0 To lstCustom.Items.Count - 1
                If rcnt = e.Index Then
                    If e.NewValue <> CheckState.Unchecked Then
                        Continue For
                    Else
                        ' This item will end up unchecked, so the box is cleared with chkLod = 1,
                        ' and its handler leaves the other items alone.
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                Else
                    ' Another item is already unchecked, so the box cannot stay ticked; the same
                    ' chkLod guard applies.
                    If lstCustom.Items(rcnt).Checked = False Then
                        chkLod = 1
                        chkCustomSelectAll.Checked = False
                        chkLod = 0
                        Exit Sub
                    End If
                End If
            Next
            ' Every item will be ticked. With chkLod at 0 here, ticking the box lets its handler
            ' set every item to checked.
            chkCustomSelectAll.Checked = True
            chkLod = 0
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the panel's ticks. With at least one id ticked, the selection is saved for the open
    ''' combo and the lower combos are refilled. With none, the combo is set back to All and
    ''' refilled as for All. Setting SelectedValue here does not run the combo's own cascade, since
    ''' that handler acts only while its combo is the active control.
    ''' </summary>
    Private Sub btnCustomOK_Click(sender As Object, e As EventArgs) Handles btnCustomOK.Click
        Try
            Call customOKk()
            If index > 0 Then
                If cmbString = clscustomarray.Division Then
                    contentDelete(clscustomarray.Division)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Trial)
                    ' customAdd must run before getDivisionId, because the (Custom...) branch of
                    ' getDivisionId reads the customDivId that customAdd has just set.
                    customAdd(clscustomarray.Division, strarray)
                    Call getDivisionId()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    contentDelete(clscustomarray.Division)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Course, strarray)
                    Call getCourseId()
                    fillDivision()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Trial Then
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Trial, strarray)
                    ' Trial changes only affect the user list.
                    Call getTrialId()
                    fillUser()
                ElseIf cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Subject, strarray)
                    Call getSubjectId()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Term Then
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Trial)
                    customAdd(clscustomarray.Term, strarray)
                    Call getTermId()
                    fillSubject()
                    fillTrial()
                    fillUser()
                End If
            Else
                ' Nothing ticked: the combo falls back to All and its custom row is removed, so
                ' the lists below are rebuilt from every id.
                ctrl.SelectedValue = -9999
                If cmbString = clscustomarray.Division Then
                    contentDelete(clscustomarray.Division)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Trial)
                    Call getDivisionId()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Course Then
                    contentDelete(clscustomarray.Course)
                    contentDelete(clscustomarray.Division)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Trial)
                    Call getCourseId()
                    fillDivision()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Trial Then
                    contentDelete(clscustomarray.Trial)
                    Call getTrialId()
                    fillUser()
                ElseIf cmbString = clscustomarray.Term Then
                    contentDelete(clscustomarray.Term)
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Trial)
                    Call getTermId()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Subject Then
                    contentDelete(clscustomarray.Subject)
                    contentDelete(clscustomarray.Trial)
                    Call getSubjectId()
                    fillTrial()
                    fillUser()
                End If
            End If
            ' With every item ticked, the combo is set back to (Custom...) and the lower combos
            ' are refilled again from the saved ids.
            If chkCustomSelectAll.Checked = True Then
                ctrl.SelectedValue = -9998
                If cmbString = clscustomarray.Course Then
                    fillDivision()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                    ' getCourseId runs after the fills here, and fillDivision has already rebuilt
                    ' the course Tag itself.
                    Call getCourseId()
                ElseIf cmbString = clscustomarray.Trial Then
                    Call getTrialId()
                    fillUser()
                ElseIf cmbString = clscustomarray.Division Then
                    Call getDivisionId()
                    fillTerm()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Term Then
                    Call getTermId()
                    fillSubject()
                    fillTrial()
                    fillUser()
                ElseIf cmbString = clscustomarray.Subject Then
                    Call getSubjectId()
                    fillTrial()
                    fillUser()
                End If
            End If
            ctrl.Focus()
            PnlCustom.Visible = False
            ' Re-enables the filters and btnView for whichever combo opened the panel, mirroring
            ' the sets disabled in showSelectCustom.
            If ctrl.Name = "cboCourse" Then
                uEnableControls(True, cboDivision, cboSubject, cboTerm, cboTrial, cboUser, btnView)
            ElseIf ctrl.Name = "cboDivision" Then
                uEnableControls(True, cboCourse, cboSubject, cboTrial, cboTerm, cboUser, btnView)
            ElseIf ctrl.Name = "cboTrial" Then
                uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTerm, cboUser, btnView)
            ElseIf ctrl.Name = "cboTerm" Then
                uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTrial, cboUser, btnView)
            ElseIf ctrl.Name = "cboSubject" Then
                uEnableControls(True, cboCourse, cboDivision, cboTrial, cboTerm, cboUser, btnView)
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Ticks or clears every list item to match the box, unless chkLod shows the change came from
    ''' lstCustom_ItemCheck; chkLod is reset either way.
    ''' </summary>
    Private Sub chkCustomSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomSelectAll.CheckedChanged
        Try
            If chkLod = 0 Then
                If chkCustomSelectAll.Checked = True Then
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = True
                    Next
                Else
                    For i As Integer = 0 To lstCustom.Items.Count - 1
                        lstCustom.Items(i).Checked = False
                    Next
                End If
            End If
            chkLod = 0
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the panel without saving. If the open combo has no saved custom row, it is set back
    ''' to All; a combo with a saved row keeps it.
    ''' </summary>
    Private Sub btnCustomCancel_Click(sender As Object, e As EventArgs) Handles btnCustomCancel.Click
        Dim chkDataDelt As Integer
        PnlCustom.Visible = False
        uEnableControls(True, cboCourse, cboDivision, cboSubject, cboTrial, cboTerm, cboUser, btnView)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For rcnt As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                ' Item(0) is the Name column of dsCustom's table.
                If dsCustom.Tables(0).Rows(rcnt).Item(0) = cmbString Then
                    chkDataDelt = 1
                End If
            Next
        Else
            ' With no saved custom rows at all, the combo goes straight back to All.
            ctrl.SelectedValue = -9999
        End If
        If chkDataDelt = 0 Then
            ctrl.Focus()
            If cmbString = clscustomarray.Course Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Course)
                End If
            ElseIf cmbString = clscustomarray.Division Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Division)
                End If
            ElseIf cmbString = clscustomarray.Term Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Term)
                End If
            ElseIf cmbString = clscustomarray.Trial Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Trial)
                End If
            ElseIf cmbString = clscustomarray.Subject Then
                If ctrl.SelectedIndex = -1 Then
                    contentDelete(clscustomarray.Subject)
                End If
            End If
            ctrl.SelectedValue = -9999
        End If
        ' If the box was ticked, clearing it runs its handler, which unticks every list item.
        chkCustomSelectAll.Checked = False
    End Sub

#End Region
End Class
