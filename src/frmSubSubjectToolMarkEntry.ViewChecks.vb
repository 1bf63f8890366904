' Checks the filter selections on the sub-subject tool mark entry form before marks are viewed,
' and looks up the trial and tool setup those checks need. isValidView runs the checks in a fixed
' order: every combo must hold a value other than -99999, tools must exist (and, for part 1, their
' max marks must add up to txtMaxMark), a grading scale must exist, no other kind of mark entry
' may already exist, and the user must pass the allotment and lock checks. Several helpers
' communicate through form fields: dt, courseSubjectTrialId and CourseSubSubjectTrialId are
' written by the lookups and read by later queries. For that reason each lock check refreshes
' courseSubjectTrialId before querying. existTrial separately decides whether the chosen trial is
' already configured and either loads its max mark or refills the trial list.
Imports System.Data.OleDb
Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

#Region "Set Data"

    ''' <summary>
    ''' Acts only when cboSubject holds more than one item. It loads the configured trial rows for
    ''' every listed subject, then filters them in memory by the five current selections. A match
    ''' loads the max mark and returns. No match, or no rows at all, refills the trial list and
    ''' clears txtMaxMark.
    ''' </summary>
    Private Sub existTrial()
        Dim dtSubject As New DataTable

        If cboSubject.Items.Count > 1 Then
            dtSubject = getSubjectDetails()

            If dtSubject.Rows.Count > 0 Then
                Dim Query As String
                Dim i As Long
                ' The DataTable.Select filter is built from the selected values. For example,
                ' subject 4, assessment 2, term 1, trial 3 and sub-subject 7 give
                ' "CourseSubjectId=4 And CourseSubjectAssessmentId=2 And TermId=1 And TrialId=3
                ' And SubjectId=7". Only rows matching all five are counted.
                i = dtSubject.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count
                If i > 0 Then
                    getMaxMark()
                    Exit Sub
                Else
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            Else
                fillTrial()
                uTxtClear(txtMaxMark)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a comma list of the first-column values of all cboSubject items except -99999. For
    ''' example, items 5, -99999 and 8 give "5,8". Because of the inner joins, only trials that have
    ''' a sub-subject row with at least one tool row are returned.
    ''' </summary>
    Private Function getSubjectDetails() As DataTable
        Dim CourseSubjectIs As String = String.Empty
        Dim Query As String
        For k As Integer = 0 To cboSubject.Items.Count - 1
            If cboSubject.Items(k)(0) <> -99999 Then
                CourseSubjectIs = CourseSubjectIs & cboSubject.Items(k)(0) & ","
            End If
        Next

        ' Drops the trailing comma left by the loop, so "5,8," becomes "5,8" inside the IN list.
        CourseSubjectIs = CourseSubjectIs.TrimEnd(",")

        Query = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.MaxMark, USACourseSubjectTrial.CourseSubjectTrialId,USACourseSubSubjectTrial.SubjectId
                                    FROM (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId
                                    WHERE (((USACourseSubjectAssessment.CourseSubjectId) In(" + CourseSubjectIs + ")))"
        ' The result is stored in the shared form field dt as well as returned. It stays there
        ' until the next lookup overwrites it.
        dt = getDataTable(Query, conSchool, Nothing)
        Return dt
    End Function


    ''' <summary>
    ''' Configures the shared frmSelect popup to list Staffs rows with TeachingStaff&lt;&gt;0,
    ''' ordered by Name, in one visible column. When popupPosition is "EnteredBy", the popup sits
    ''' 350 px right of this form with the caption "Entered By". Any other value places it at 615 px
    ''' with the caption "Checked By". Every property is set before ShowDialog, which blocks until
    ''' the popup closes.
    ''' </summary>
    Private Sub SelectTeacher()
        With frmSelect
            Call .LoadSelectDet("StaffID", "Name", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Staffs"
            .currOrderBy = "Name"
            .IsExtendedSearch = False
            If popupPosition = "EnteredBy" Then
                .currLeft = Me.Location.X + 350
            Else
                .currLeft = Me.Location.X + 615
            End If

            .currTop = Me.Location.Y + 360
            .currConn = conSchool
            .currWhere = "TeachingStaff<>0"
            .currFormHW(290, 350)
            If popupPosition = "EnteredBy" Then
                .currCapName1 = "Entered By"
            Else
                .currCapName1 = "Checked By"
            End If
            .currColWidth(8, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub
#End Region

    ''' <summary>
    ''' The ElseIf chain stops at the first failing check, so the database checks run only once all
    ''' eight combos hold values. Each failure returns False, shows a message and moves focus.
    ''' isValidTool and isValidGradingScale return True on failure. isValidTool,
    ''' isAssessmentMarkEntryDone and isLocked show their own messages.
    ''' </summary>
    Private Function isValidView() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboDivision.SelectedValue = -99999 Then
            uMsgE(" Select Division")
            cboDivision.Focus()
            Return False
        ElseIf cboPart.SelectedValue = -99999 Then
            uMsgE(" Select Part")
            cboPart.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf cboSubSubject.SelectedValue = -99999 Then
            uMsgE(" Select Sub Subject")
            cboSubSubject.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf isValidTool() = True Then
            initSet()
            btnView.Focus()
            Return False
        ElseIf isValidGradingScale() Then
            uMsgE("Set Grading scale of Min% and Max% using Grade")
            btnView.Focus()
            Return False
        ElseIf isAssessmentMarkEntryDone() Then
            btnView.Focus()
            Return False
        ElseIf isLocked() Then
            btnView.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Users whose power id is 1 skip every lock check. For anyone else, four checks run in order.
    ''' The first one that reports a block resets the form with initSet and shows the same refusal
    ''' message, so later checks are not run.
    ''' </summary>
    Private Function isLocked() As Boolean
        If gLoginUserPowerId = 1 Then
            Return False
        Else
            If checkMarkEntryAllot() Then
                initSet()
                mdlMsgBox.uMsgE("User has no power to view this data")
                Return True
            ElseIf checkMarkEntryLock() Then
                initSet()
                mdlMsgBox.uMsgE("User has no power to view this data")
                Return True
            ElseIf checkDatewiseSubsubjectEntryLock() Then
                initSet()
                mdlMsgBox.uMsgE("User has no power to view this data")
                Return True
            ElseIf checkDatewiseEntryLock() Then
                initSet()
                mdlMsgBox.uMsgE("User has no power to view this data")
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' When the USA_USER_POWER_SUBJECTS parameter is 0, allotment is not enforced. Otherwise the
    ''' user needs a USAUserPowerSubSubject row matching the user, subject, sub-subject and
    ''' division. A missing row returns True, which blocks the view.
    ''' </summary>
    Private Function checkMarkEntryAllot() As Boolean
        If getParams("USA_USER_POWER_SUBJECTS", conReg, Nothing) = 0 Then
            Return False
        Else
            If Not isExistingRecord("USAUserPowerSubSubject", "UserId=" & gLoginUserId & " And CourseSubjectId=" & cboSubject.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue & " And DivisionId=" & cboDivision.SelectedValue, Nothing) Then
                Return True
            Else : Return False
            End If
        End If
    End Function

    Private Function checkMarkEntryLock() As Boolean
        ' This call must come first so that courseSubjectTrialId matches the current assessment,
        ' term and trial. If the lookup finds no row, the id keeps its previous value.
        getCourseSubjectTrialId()
        ' A result of "Y" from getUserPowerFinal counts as locked. Any other value allows the
        ' view.
        If mdlGeneral.getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, Nothing) = "Y" Then
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' Looks for a finalised sub-subject lock for this trial, division and sub-subject whose
    ''' LockDate falls on or before the server date. Any matching row returns True.
    ''' </summary>
    Private Function checkDatewiseSubsubjectEntryLock() As Boolean
        Dim strSql As String = ""

        getCourseSubjectTrialId()
        ' The server date is formatted as MM/dd/yyyy with the invariant culture and wrapped in #
        ' so it forms a date literal. This keeps the comparison independent of the machine's
        ' regional settings.
        strSql = "Select USAUserPowerFinalSubSubject.FinalSubSubjectId
                    From USAUserPowerFinal INNER Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    Where (((USAUserPowerFinalSubSubject.Finalised) = 'Y') And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And ((USAUserPowerFinalSubSubject.SubSubjectId) = " & cboSubSubject.SelectedValue & ") And USAUserPowerFinalSubSubject.LockDate <= #" & Convert.ToDateTime(mdlDatabase.getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )"
        Dim cmd As New OleDbCommand(strSql, conSchool)
        ' ExecuteScalar returns Nothing when the query yields no rows, so any returned value means
        ' a lock row exists.
        If Not cmd.ExecuteScalar Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds finalised trial-level locks for this trial and division that have a LockDate on or
    ''' before the server date. These are left-joined to their sub-subject rows. The outcome depends
    ''' only on the first row returned. For example, a first row of (FinalId 10, FinalSubSubjectId
    ''' NULL) gives True, while (10, 55) gives False. No rows gives False.
    ''' </summary>
    Private Function checkDatewiseEntryLock() As Boolean
        Dim dtUWCLock As New DataTable

        getCourseSubjectTrialId()
        dtUWCLock = mdlDatabase.getDataTable("Select USAUserPowerFinal.FinalId,USAUserPowerFinalSubSubject.FinalSubSubjectId
                       From USAUserPowerFinal Left Join USAUserPowerFinalSubSubject On USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId
                    Where (((USAUserPowerFinal.Finalised) = 'Y') And ((USAUserPowerFinal.LockDate) Is Not Null) And ((USAUserPowerFinal.CourseSubjectTrialId) = " & courseSubjectTrialId & ") And ((USAUserPowerFinal.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(mdlDatabase.getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "# )", conSchool, Nothing)
        If dtUWCLock.Rows.Count > 0 Then
            For j = 0 To dtUWCLock.Rows.Count - 1
                If Not IsDBNull(dtUWCLock.Rows(j)("FinalSubSubjectId")) Then
                    Return False
                Else
                    Return True
                End If
            Next
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up CourseSubjectTrialId for the selected assessment, term and trial, optionally inside
    ''' the caller's transaction. The query result goes into the shared field dt. Only the first row
    ''' is used, and when no row matches, courseSubjectTrialId is left unchanged.
    ''' </summary>
    Private Sub getCourseSubjectTrialId(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim Query As String
        Query = "SELECT USACourseSubjectTrial.CourseSubjectTrialId From USACourseSubjectTrial Where  USACourseSubjectTrial.CourseSubjectAssessmentId =" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue
        If transObj Is Nothing Then
            dt = getDataTable(Query, conSchool, Nothing)
        Else
            dt = getDataTable(Query, conSchool, transObj)
        End If
        If dt.Rows.Count > 0 Then
            courseSubjectTrialId = dt.Rows(0).Item("CourseSubjectTrialId")
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the tool setup is invalid, after showing a message. The local dt hides the
    ''' form field, but getCourseSubSubjectTrialTools still overwrites the field.
    ''' </summary>
    Private Function isValidTool() As Boolean
        Dim dt As New DataTable
        Dim maxMarkTotal As Double = 0
        dt = getCourseSubSubjectTrialTools()
        ' Tool max marks are summed only when cboPart.Tag equals gcnstPart1Id. Other parts only
        ' need at least one tool.
        If (cboPart.Tag = gcnstPart1Id) Then
            For k = 0 To dt.Rows.Count - 1
                maxMarkTotal += dt.Rows(k).Item("MaxMark")
            Next
        End If
        If dt.Rows.Count = 0 Then
            mdlMsgBox.uMsgE("Set Tool for selected assessment")
            Return True
        ElseIf (cboPart.Tag = gcnstPart1Id) Then
            ' Val reads the leading number of the text. For example, tools of 10 and 15 pass
            ' against "25" but fail against "20". Text with no leading number reads as 0.
            If maxMarkTotal <> Val(txtMaxMark.Text) Then
                mdlMsgBox.uMsgE("Total max.score of tools of '" & cboSubSubject.Text & "' is not equal to max.score set to the assessment '" & cboTrial.Text & "' for this subject")
                Return True
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns True when no grade of the current gradeTypeId has both MinPercentage and
    ''' MaxPercentage set. That is the failing case for isValidView. A single complete grade row is
    ''' enough to return False.
    ''' </summary>
    Private Function isValidGradingScale() As Boolean
        Dim Query As String
        Query = "SELECT 1 From USAGradeMaster Where (((USAGradeMaster.MinPercentage) Is Not Null) And ((USAGradeMaster.MaxPercentage) Is Not Null) And ((USAGradeMaster.GradeTypeId) =" & gradeTypeId & ")) "
        Dim Cmd = New OleDbCommand
        Cmd = New OleDbCommand(Query, conSchool)
        If Not Cmd.ExecuteScalar Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs four queries for the selected subject, assessment, division, trial and term. The
    ''' trial-entry and assessment queries filter division through their entry-by tables. The
    ''' criteria and tool queries filter it through Students.DivisionId.
    ''' </summary>
    Private Function isAssessmentMarkEntryDone() As Boolean
        Dim dttrialEntry As New DataTable
        Dim dtCriteriaEntry As New DataTable
        Dim dtToolEntry As New DataTable
        Dim dtAssessmentEntry As New DataTable
        dttrialEntry = mdlDatabase.getDataTable(("SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntry.CourseSubjectId, USACourseSubjectTrial.CourseSubjectAssessmentId, USASubSubjectTrialEntryBy.DivisionId, USACourseSubjectTrial.TrialId, USACourseSubSubjectTrial.SubjectId
                    FROM USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN  ((USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId
                    WHERE (((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))"), conSchool, Nothing)
        dtCriteriaEntry = mdlDatabase.getDataTable(("SELECT USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId, USAToolMarkEntryDet.CourseSubjectTrialToolId, USACriteriaMarkEntryDet.Mark, USACriteriaMarkEntryDet.MarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade
                    FROM USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId 
                    WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((Students.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))"), conSchool, Nothing)
        dtToolEntry = mdlDatabase.getDataTable(("SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName, USAToolMarkEntryDet.CourseSubjectTrialToolId, USAToolMarkEntryDet.Mark, USAToolMarkEntryDet.MarkInPer, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName, USAToolMarkEntryDet.Description AS ToolDescription
                    FROM USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN (((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId 
                    WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((Students.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))"), conSchool, Nothing)
        dtAssessmentEntry = mdlDatabase.getDataTable(("SELECT USATrialMarkEntry.TrialEntryId, USATrialEntryBy.TrialEntryById, USATrialMarkEntryDet.TrialEntryDetId, USATrialEntryBy.EntryDate, USATrialEntryBy.StaffId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description
                    FROM USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN ((USATrialEntryBy INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId
                    WHERE (((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))"), conSchool, Nothing)

        ' Existing sub-subject trial entries allow the view outright. Only when there are none are
        ' other entry kinds checked, in order: criteria, then tool, then assessment. The first one
        ' found resets the form and blocks the view with a message naming that kind.
        If dttrialEntry.Rows.Count = 0 Then
            If dtCriteriaEntry.Rows.Count > 0 Then
                initSet()
                mdlMsgBox.uMsgE("Cannot View; Criteria mark entry already done")
                Return True
            ElseIf dtToolEntry.Rows.Count > 0 Then
                initSet()
                mdlMsgBox.uMsgE("Cannot View; Tool mark entry already done")
                Return True
            ElseIf dtAssessmentEntry.Rows.Count > 0 Then
                initSet()
                mdlMsgBox.uMsgE("Cannot View; Assessment mark entry already done")
                Return True
            Else
                Return False
            End If
        Else : Return False
        End If
    End Function
    ''' <summary>
    ''' First sets CourseSubSubjectTrialId through getCourseSubSubjectTrialId, passing the
    ''' transaction along. It then lists that trial's tools ordered by ToolOrder and then by
    ''' ToolName. The inner join to USAToolMaster leaves out any tool without a master row. The
    ''' result also overwrites the shared field dt.
    ''' </summary>
    Private Function getCourseSubSubjectTrialTools(Optional ByVal transObj As OleDbTransaction = Nothing) As DataTable
        Dim strSql As String = String.Empty
        getCourseSubSubjectTrialId(transObj)
        strSql = "SELECT USACourseSubSubjectTrialTool.CourseSubSubjectTrialToolId, USACourseSubSubjectTrialTool.MaxMark, USAToolMaster.ToolName
                    FROM USAToolMaster INNER JOIN USACourseSubSubjectTrialTool ON USAToolMaster.ToolId = USACourseSubSubjectTrialTool.ToolId
                    WHERE (((USACourseSubSubjectTrialTool.CourseSubSubjectTrialId)=" & CourseSubSubjectTrialId & "))
                    ORDER BY USACourseSubSubjectTrialTool.ToolOrder, USAToolMaster.ToolName"
        If transObj Is Nothing Then
            dt = getDataTable(strSql, conSchool, Nothing)
        Else
            dt = getDataTable(strSql, conSchool, transObj)
        End If
        Return dt
    End Function
End Class
