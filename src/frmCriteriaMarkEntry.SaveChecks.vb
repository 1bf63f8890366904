' Pre-save checks and save helpers for the criteria mark entry form. The tool and criteria readers
' rebuild their SQL from shared fields such as courseSubjectTrialId, which getCourseSubjectTrialId
' refreshes, so it must run before the query string is built. isValidTool needs tool max marks to
' add up to the assessment's max mark and criteria marks to add up to their tool's mark. The rank
' and entry checks stop save, import, export or delete once later results exist. The save helpers
' write the trial entry header and the entered-by row and reuse the shared ht, dt and
' trialEntryById fields.
Imports System.Data.OleDb
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Returns the tools set for the current course subject trial in ToolOrder order, and also
    ''' leaves them in the shared dt field. A non-empty toolIds is placed unquoted inside IN(...),
    ''' so it must be a comma-separated list of numeric ids; for example "3,7" limits the result to
    ''' those two tools.
    ''' </summary>
    Private Function getToolDetails(Optional ByVal transObj As OleDbTransaction = Nothing, Optional toolIds As String = "") As DataTable
        Dim strSql As String
        strSql = String.Empty

        ' Must come first: the query text below reads courseSubjectTrialId, so skipping this would
        ' filter on a stale or unset trial.
        getCourseSubjectTrialId(transObj)

        If toolIds = "" Then
            strSql = "Select USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolId, USAToolMaster.ToolName,MaxMark From USAToolMaster INNER Join USACourseSubjectTrialTool On USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ")) Order By USACourseSubjectTrialTool.ToolOrder "
        Else
            strSql = "Select USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolId, USAToolMaster.ToolName,MaxMark From USAToolMaster INNER Join USACourseSubjectTrialTool On USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ") AND USACourseSubjectTrialTool.ToolId IN(" & toolIds & ")) Order By USACourseSubjectTrialTool.ToolOrder "
        End If

        ' With a transaction, the read goes through it so it runs inside the same unit of work as
        ' the caller's writes.
        If transObj Is Nothing Then
            dt = getDataTable(strSql, conSchool)
        Else
            dt = getDataTable(strSql, conSchool, transObj)
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Returns every criterion of every tool in the trial, each tagged with its
    ''' CourseSubjectTrialToolId so callers can group criteria per tool. The WHERE clause reads the
    ''' courseSubjectTrialId field; in isValidTool this runs right after getToolDetails, which
    ''' refreshes that field.
    ''' </summary>
    Private Function getCriteriaDetails(Optional ByVal transObj As OleDbTransaction = Nothing) As DataTable
        Dim strSql As String
        strSql = String.Empty

        getCourseSubjectToolId(transObj)

        strSql = "Select  USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACriteriaMaster.CriteriaName, USACourseSubjectToolCriteria.CriteriaId, USACourseSubjectToolCriteria.MaxMark From USACriteriaMaster INNER Join (USACourseSubjectTrialTool INNER Join USACourseSubjectToolCriteria On USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) On USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ")) Order By USACourseSubjectToolCriteria.CriteriaOrder "


        If transObj Is Nothing Then
            dt = getDataTable(strSql, conSchool)
        Else
            dt = getDataTable(strSql, conSchool, transObj)
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Sets up the shared frmSelect lookup to list Staffs rows whose TeachingStaff is non-zero,
    ''' sorted by Name, then shows it modally. popupPosition selects both the offset and the
    ''' caption: "EnteredBy" gives form X + 355 and "Entered By"; any other value gives X + 625 and
    ''' "Checked By".
    ''' </summary>
    Private Sub SelectTeacher()

        With frmSelect
            .LoadSelectDet("StaffID", "Name", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Staffs"
            .currOrderBy = "Name"
            .IsExtendedSearch = False
            If popupPosition = "EnteredBy" Then
                .currLeft = Me.Location.X + 355
            Else
                .currLeft = Me.Location.X + 625
            End If

            .currTop = Location.Y + 360
            .currConn = conSchool
            .currWhere = "TeachingStaff<>0"
            .currFormHW(300, 350)
            .currFormHW(295, 350)
            If popupPosition = "EnteredBy" Then
                .currCapName1 = "Entered By"
            Else
                .currCapName1 = "Checked By"
            End If
            ' Only the first of the ten widths is non-zero, in line with currCols = 1 below.
            .currColWidth(8, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Calls getPartId first with the same transaction, then lists the grades of the gradeTypeId
    ''' field, each with its point value and Min/MaxPercentage band. Unlike the other readers,
    ''' tranObj is passed straight to getDataTable even when it is Nothing.
    ''' </summary>
    Private Function getGrade(Optional ByVal tranObj As OleDbTransaction = Nothing) As DataTable
        Dim strSql As String

        getPartId(tranObj)

        strSql = "Select GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage  " &
             "FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & gradeTypeId

        dt = getDataTable(strSql, conSchool, tranObj)
        Return dt
    End Function


    ''' <summary>
    ''' Returns True only when neither generated ranks nor existing mark entries block the action.
    ''' isImport follows trialMarkEntryDone's codes: 0 save, 1 export, any other value import.
    ''' </summary>
    Private Function checkMarkEntryDone(Optional ByVal isImport As Integer = 0) As Boolean
        ' Remaps the mode for IsRankGeneratedSave, which uses 0 for save, 1 for import and shows
        ' nothing for other values. So 0 stays 0, export (1) becomes 2 and stays silent there, and
        ' import becomes 1. Example: isImport = 1 passes 2, and the export message on the next
        ' line is the only one shown.
        If IsRankGeneratedSave(If(isImport = 0, 0, If(isImport = 1, 2, 1))) = True Then
            If isImport = 1 Then uMsgE("Can't Export; Rank is already Generated")
            btnSave.Focus()
            Return False
        ElseIf trialMarkEntryDone(isImport) = True Then
            initSet()
            btnSave.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when saving may proceed. Each failing branch shows its message (isValidTool
    ''' shows its own) and moves focus before returning False.
    ''' </summary>
    Private Function isValidSave() As Boolean
        ' isValidTool's result is inverted: True means a configuration problem was found and
        ' reported.
        If isValidTool() = True Then
            initSet()
            btnSave.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(dtpDate.Value) = True Then
            uMsgE(" Select Date")
            cboDivision.Focus()
            Return False
        ElseIf isSubSubjectSettingsDone() = True Then
            uMsgE("Cannot Save; Sub Subject Mark Entry already done")
            btnSave.Focus()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Looks up the PartId of the selected course part. Only when it equals gcnstPart1Id does it
    ''' test the trial, periodic and term rank lists, in that order. The first one with rows shows
    ''' its message and returns True. isImport 0 shows save wording, 1 shows import wording, and
    ''' other values return True without a message.
    ''' </summary>
    Private Function IsRankGeneratedSave(Optional ByVal isImport As Integer = 0) As Boolean

        Dim strQuery As String
        Dim dtPart As New DataTable

        strQuery = "SELECT USAPartMaster.PartId
                    FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId
                    WHERE (((USACoursePart.CoursePartId)=" & cboPart.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))"
        dtPart = getDataTable(strQuery, conSchool)

        If dtPart.Rows.Count > 0 Then
            If dtPart.Rows(0)("PartId") = gcnstPart1Id Then
                If IsAssessmentRankSave() = True Then
                    If isImport = 0 Then
                        uMsgE("Can't Save; Assessment Rank is already Generated")
                    ElseIf isImport = 1 Then
                        uMsgE("Can't Import; Assessment Rank is already Generated")
                    End If
                    Return True
                ElseIf IsPeriodicRankSave() = True Then
                    If isImport = 0 Then
                        uMsgE("Can't Save; Periodic Assessment Rank is already Generated")
                    ElseIf isImport = 1 Then
                        uMsgE("Can't Import; Periodic Assessment Rank is already Generated")
                    End If
                    Return True
                ElseIf IsTermRankSave() = True Then
                    If isImport = 0 Then
                        uMsgE("Can't Save; Term Rank is already Generated")
                    ElseIf isImport = 1 Then
                        uMsgE("Can't Import; Term Rank is already Generated")
                    End If
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' True when any trial rank-list detail exists for the selected term, course and trial on a
    ''' subject whose course part has PartId 1. Only the presence of rows matters.
    ''' </summary>
    Private Function IsAssessmentRankSave() As Boolean

        Dim strQuery As String
        Dim dt As New DataTable

        strQuery = "SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        dt = getDataTable(strQuery, conSchool)

        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same presence test on the periodic rank lists, filtered by course and term only, so any
    ''' trial of that term blocks.
    ''' </summary>
    Private Function IsPeriodicRankSave() As Boolean

        Dim strQuery As String
        Dim dt As New DataTable

        strQuery = "SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        dt = getDataTable(strQuery, conSchool)

        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same presence test on the term rank lists, by course and term.
    ''' </summary>
    Private Function IsTermRankSave() As Boolean

        Dim strQuery As String
        Dim dt As New DataTable

        strQuery = "SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        dt = getDataTable(strQuery, conSchool)

        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Delete-side twin of IsRankGeneratedSave with the same order of checks, but it always uses
    ''' delete wording and takes no mode.
    ''' </summary>
    Private Function IsRankGeneratedDelete() As Boolean

        Dim strQuery As String
        Dim dtPart As New DataTable

        strQuery = "SELECT USAPartMaster.PartId
                    FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId
                    WHERE (((USACoursePart.CoursePartId)=" & cboPart.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))"
        dtPart = getDataTable(strQuery, conSchool)

        If dtPart.Rows.Count > 0 Then
            If dtPart.Rows(0)("PartId") = gcnstPart1Id Then
                If IsAssessmentRankDelete() = True Then
                    uMsgE("Can't Delete; Assessment Rank is already Generated")
                    Return True
                ElseIf IsPeriodicRankDelete() = True Then
                    uMsgE("Can't Delete; Periodic Assessment Rank is already Generated")
                    Return True
                ElseIf IsTermRankDelete() = True Then
                    uMsgE("Can't Delete; Term Rank is already Generated")
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Same query as IsAssessmentRankSave, used for the delete path.
    ''' </summary>
    Private Function IsAssessmentRankDelete() As Boolean

        Dim strQuery As String
        Dim dt As New DataTable

        strQuery = "SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        dt = getDataTable(strQuery, conSchool)

        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same query as IsPeriodicRankSave, used for the delete path.
    ''' </summary>
    Private Function IsPeriodicRankDelete() As Boolean

        Dim strQuery As String
        Dim dt As New DataTable

        strQuery = "SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        dt = getDataTable(strQuery, conSchool)

        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same query as IsTermRankSave, used for the delete path.
    ''' </summary>
    Private Function IsTermRankDelete() As Boolean

        Dim strQuery As String
        Dim dt As New DataTable

        strQuery = "SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        dt = getDataTable(strQuery, conSchool)

        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the configuration is not usable and has shown a message. For Part 1 it
    ''' adds up all tool max marks and compares each tool's criteria total with that tool's MaxMark,
    ''' recording mismatching tool names. The checks run in order: no tools, no criteria, then tool
    ''' total against txtMaxMark, then criteria mismatches. For other parts only the first two
    ''' checks can fail.
    ''' </summary>
    Private Function isValidTool() As Boolean
        Dim Tools As New DataTable
        Dim toolCriteria As New DataTable
        Dim rows() As DataRow

        Dim toolTotalMark As Double = 0
        Dim toolCriteriaTotalMark As Double = 0
        Tools = getToolDetails()
        toolCriteria = getCriteriaDetails()
        Dim count As Integer
        Dim toolNotEqual As New List(Of String)
        If cboPart.Tag = gcnstPart1Id Then 'Part -1
            count = 0
            For i = 0 To Tools.Rows.Count - 1
                toolTotalMark += Tools.Rows(i)("MaxMark")
                ' Picks this tool's criteria from the criteria table by id. Example: a tool with
                ' MaxMark 20 and criteria 8, 8 and 4 totals 20 and passes; criteria 8 and 8 total
                ' 16 and are counted as a mismatch.
                rows = toolCriteria.Select("CourseSubjectTrialToolId=" & Tools.Rows(i)("CourseSubjectTrialToolId"))
                ' A tool with no criteria rows is left out of the per-tool comparison; only an
                ' empty criteria table overall is reported.
                If rows.Count > 0 Then
                    ' Reset for each tool so one tool's criteria total does not carry into the
                    ' next.
                    toolCriteriaTotalMark = 0
                    For j = 0 To rows.Count - 1
                        toolCriteriaTotalMark += rows(j)("MaxMark")
                    Next
                    If Val(Tools.Rows(i)("MaxMark")) <> Val(toolCriteriaTotalMark) Then
                        toolNotEqual.Add(Tools.Rows(i)("ToolName"))
                        count += 1
                    End If
                End If
            Next
        Else ' Part -2 
            toolTotalMark = 0
        End If

        ' Set as a side effect for every part, before any check fails, so toolNo reflects the tool
        ' count even when False is not returned.
        toolNo = Tools.Rows.Count 'Defines No. of tools which are should be get set to a assessment


        If Tools.Rows.Count = 0 Then
            uMsgE("Set Tool and Criteria for selected assessment")
            Return True
        ElseIf toolCriteria.Rows.Count = 0 Then
            uMsgE("Set Criteria for selected assessment")
            Return True

        ElseIf cboPart.Tag = gcnstPart1Id AndAlso toolTotalMark <> Val(txtMaxMark.Text) Then
            uMsgE("Total max.score Of tools Of '" & cboSubject.Text & "' is not equal to max.score set to the assessment '" & cboTrial.Text & "' for this subject.")
            Return True
        ElseIf count <> 0 Then
            uMsgE("Total max.score of criterias of subject '" & cboSubject.Text & "' is not equal to max.score set to the tools for this assessment.")
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks for entries already stored for the grid's students under trialEntryId, and reports
    ''' which level of entry exists. The first query finds tool-entry rows; the second finds
    ''' tool-entry rows that also have criteria rows. Returns True in the two blocking cases below.
    ''' isImport 0 means save, 1 export, and any other value import.
    ''' </summary>
    Private Function trialMarkEntryDone(ByVal isImport As Integer) As Boolean

        Call getIds()
        Dim QueryString As String
        Dim strAdmissionNo As String
        Dim countTrialEntry, countToolEntry As Integer
        Dim cmd As OleDbCommand
        Dim admissionNos As New List(Of Object)
        countTrialEntry = 0
        countToolEntry = 0
        'For Trial Entry
        strAdmissionNo = String.Empty
        ' Rows 0 to 2 are skipped, so only rows from index 3 onward add admission numbers.
        For i = 3 To dgvCriteriaMarkEntry.Rows.Count - 1

            If dgvCriteriaMarkEntry.Rows(i).Cells(cxAdmissionNo).Value IsNot Nothing Then
                ' One "?" per filled admission cell, with the value added to admissionNos in the
                ' same order. For example, three students give "?,?,?" after the trailing comma is
                ' trimmed.
                strAdmissionNo &= "?,"
                admissionNos.Add(dgvCriteriaMarkEntry.Rows(i).Cells(cxAdmissionNo).Value)
            End If
        Next
        strAdmissionNo = strAdmissionNo.TrimEnd(",")
        ' With no students the filter becomes IN (NULL), which matches no row, and no parameters
        ' are added, so both flags stay 0.
        If strAdmissionNo = String.Empty Then strAdmissionNo = "NULL"

        QueryString = "SELECT 1 FROM USAToolMarkEntryDet WHERE USAToolMarkEntryDet.TrialEntryDetId IN " &
                        "(SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntryDet" & vbCrLf &
                              "                              WHERE (((USATrialMarkEntryDet.TrialEntryId) =" & trialEntryId & ") And ((USATrialMarkEntryDet.AdmissionNo) IN (" & strAdmissionNo & "))))"
        cmd = New System.Data.OleDb.OleDbCommand(QueryString, conSchool)
        For Each admissionNo As Object In admissionNos
            ' OleDb binds "?" placeholders by position, so values must be added in the same order
            ' as the placeholders; the same list serves the second query, which has the same
            ' placeholders.
            cmd.Parameters.AddWithValue("?", admissionNo)
        Next
        ' ExecuteScalar gives 1 when at least one row matches; with no row the flag stays 0.
        If cmd.ExecuteScalar() = 1 Then
            countTrialEntry = 1
        End If
        'For Tool Entry 
        QueryString = "SELECT 1 From USAToolMarkEntryDet INNER Join USACriteriaMarkEntryDet On USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId " &
                    " Where (((USAToolMarkEntryDet.TrialEntryDetId) IN (Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntryDet " &
                    " Where (((USATrialMarkEntryDet.TrialEntryId) =" & trialEntryId & ") And ((USATrialMarkEntryDet.AdmissionNo) IN (" & strAdmissionNo & ")))))) "
        ' A match here means criteria-level marks already exist under the tool entries.
        cmd = New System.Data.OleDb.OleDbCommand(QueryString, conSchool)
        For Each admissionNo As Object In admissionNos
            cmd.Parameters.AddWithValue("?", admissionNo)
        Next
        If cmd.ExecuteScalar() = 1 Then
            countToolEntry = 1
        End If

        ' Example: trialEntryById = 5 with no tool rows means marks were entered at assessment
        ' level, so the assessment message applies. Tool rows without criteria rows mean
        ' tool-level entry. When both queries match, the criteria entry belongs to this form and
        ' neither branch blocks.
        If countTrialEntry = 0 And countToolEntry = 0 And trialEntryById <> -1 Then
            If isImport = 0 Then
                uMsgE("Cannot Save; Assessment Mark entry already done")
            ElseIf isImport = 1 Then
                uMsgE("Cannot Export; Assessment Mark entry already done")
            Else
                uMsgE("Cannot Import; Assessment Mark entry already done")
            End If
            Return True
        ElseIf countTrialEntry = 1 And countToolEntry = 0 Then
            If isImport = 0 Then
                uMsgE("Cannot Save; Tool Mark entry already done")
            ElseIf isImport = 1 Then
                uMsgE("Cannot Export; Tool Mark entry already done")
            Else
                uMsgE("Cannot Import; Tool Mark entry already done")
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' Stores the checkbox as 1 or 0 under AVOID_TERMINATE_STUDENTS for this form name, through
    ''' conReg with no transaction.
    ''' </summary>
    Private Sub saveSystemSettings()
        If chkAvoidStudents.Checked = True Then
            SaveFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", 1, conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "AVOID_TERMINATE_STUDENTS", 0, conReg, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Resets valueChanged, empties the grid, then rebuilds it with viewDetails, inside tranObj
    ''' when one is given.
    ''' </summary>
    Private Sub saveRefresh(Optional ByVal tranObj As OleDbTransaction = Nothing)
        valueChanged = False
        dgvCriteriaMarkEntry.Rows.Clear()
        viewDetails(tranObj)
    End Sub
    ''' <summary>
    ''' Returns only the tool ids configured for the trial, after refreshing courseSubjectTrialId
    ''' with the same transaction.
    ''' </summary>
    Private Function getSetCourseSubjectTrialTool(ByVal tranObj As OleDbTransaction) As DataTable
        Dim strSql As String
        strSql = String.Empty
        getCourseSubjectTrialId(tranObj)
        strSql = "Select USACourseSubjectTrialTool.CourseSubjectTrialToolId FROM USACourseSubjectTrialTool WHERE (((USACourseSubjectTrialTool.CourseSubjectTrialId)=" & courseSubjectTrialId & ")) "

        If tranObj Is Nothing Then
            dt = getDataTable(strSql, conSchool)
        Else
            dt = getDataTable(strSql, conSchool, tranObj)
        End If

        Return dt
    End Function
    ''' <summary>
    ''' Writes the trial entry header keyed by trialEntryId. saveRecords gets no condition here,
    ''' unlike the updates in saveTrialMarkentryBy, which pass a TrialEntryById condition. This
    ''' replaces the shared ht contents.
    ''' </summary>
    Private Sub saveTrialMarkEntry(ByVal tranObj As OleDbTransaction)

        ht = New Hashtable
        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("CourseSubjectTrialId", courseSubjectTrialId)
        ht.Add("CourseSubjectId", cboSubject.SelectedValue)
        ht.Add("TermId", cboTerm.SelectedValue)
        saveRecords("USATrialMarkEntry", ht, , conSchool, tranObj)

    End Sub

    ''' <summary>
    ''' Saves who entered and checked the marks for trial, division and optional subject. When
    ''' trialEntryById is -1 it first looks for a matching row: a hit adopts its id and updates it,
    ''' and a miss saves a new row under an id from getNewId. A known id is updated directly.
    ''' </summary>
    Private Sub saveTrialMarkentryBy(ByVal tranObj As OleDbTransaction)

        ht = New Hashtable
        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("DivisionId", cboDivision.SelectedValue)
        ' -99999 means no staff was chosen, so DBNull is stored in place of an id; the checked-by
        ' combo below uses the same rule.
        If cboTeacher.SelectedValue <> -99999 Then
            ht.Add("StaffId", cboTeacher.SelectedValue)
        Else
            ht.Add("StaffId", DBNull.Value)
        End If
        If cboCheckedBy.SelectedValue <> -99999 Then
            ht.Add("CheckStaffId", cboCheckedBy.SelectedValue)
        Else
            ht.Add("CheckStaffId", DBNull.Value)
        End If
        ht.Add("UserId", gLoginUserId)
        ht.Add("EntryDate", sqlDate(dtpDate.Value, True))

        ' The same cboOption.Enabled test drives the lookup filter below, so the lookup matches a
        ' row saved the same way: a subject id, or SubjectId IS NULL.
        If cboOption.Enabled = True Then
            ht.Add("SubjectId", cboOption.SelectedValue)
        Else
            ht.Add("SubjectId", DBNull.Value)
        End If
        If trialEntryById = -1 Then
            Dim strTrialRecord As String = "SELECT USATrialEntryBy.TrialEntryById FROM USATrialEntryBy" & vbCrLf &
                                              "                      WHERE (((USATrialEntryBy.TrialEntryId)=" & trialEntryId & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") "
            If cboOption.Enabled = True Then
                strTrialRecord &= " AND ((USATrialEntryBy.SubjectId)=" & cboOption.SelectedValue & ")"
            Else
                strTrialRecord &= " AND (USATrialEntryBy.SubjectId IS NULL)"
            End If
            ' Closes the outer parenthesis opened by "(((" in the WHERE clause, after the optional
            ' subject condition.
            strTrialRecord = strTrialRecord & ")"

            dt = getDataTable(strTrialRecord, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                ' Stored in the shared field, so later saves in this session update this row
                ' rather than looking it up again.
                trialEntryById = dt.Rows(0)("TrialEntryById")
                saveRecords("USATrialEntryBy", ht, "TrialEntryById=" & trialEntryById, conSchool, tranObj)
            Else
                ' TrialEntryById goes into ht only when a new row is saved; updates find the row
                ' through the condition string.
                ht.Add("TrialEntryById", getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj))
                saveRecords("USATrialEntryBy", ht, , conSchool, tranObj)
            End If
        Else
            saveRecords("USATrialEntryBy", ht, "TrialEntryById=" & trialEntryById, conSchool, tranObj)
        End If

    End Sub

End Class
