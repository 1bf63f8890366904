' Loads one division's students, together with any saved trial, tool and criteria marks for the
' chosen trial entry, decides whether viewing is allowed, and passes the three tables to one of
' three grid-filling routines. Every query runs through getDataTable, with the optional
' transaction when one is given, so viewDetails can be called both on its own and inside an open
' transaction. Before filling the grid, viewDetails rebuilds form-level state: dtUserLck,
' dtToolLck and the Tool id list. Afterwards it clears valueChanged. checkToolMarkEntryDone asks
' the database, student by student, whether tool detail rows exist for a trial detail.
' initPaintTable creates dtTools and dtCriterias, which addRowToTool and addRowToCriteria then
' append to, and SetSelectionColor paints one grid row and records its index in ColourRow.
Imports System.Data.OleDb
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' When transObj is Nothing, each query runs on conSchool alone; otherwise each runs inside
    ''' that transaction, which must belong to conSchool.
    ''' </summary>
    Private Sub viewDetails(Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtStud As New DataTable
        Dim dtTM As New DataTable
        Dim dtCriteriaMark As New DataTable
        ' Both helpers run before any query is built and receive the same transaction.
        getPartId(transObj)
        getIds(transObj)
        ' Combo values are joined straight into the SQL text, so SelectedValue must hold a numeric
        ' id. Rows come back ordered by ClassNo and then Name, which sets the order the grid rows
        ' are built in.
        Dim qry As String = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students " & _
                            " WHERE Students.CourseID=" & cboCourse.SelectedValue & _
                            " AND Students.DivisionID=" & cboDivision.SelectedValue
        ' An enabled option combo narrows the list to students registered for that option subject
        ' under the selected course subject.
        If cboOption.Enabled = True Then
            qry &= " AND AdmissionNo IN(SELECT USAStudentOptions.AdmissionNo FROM USAStudentOptions WHERE " &
            "USAStudentOptions.CourseSubjectId=" & cboSubject.SelectedValue & _
                    " And USAStudentOptions.SubjectId=" & cboOption.SelectedValue & ")"
        End If
        ' Concatenating False produces the text False, which Access SQL reads as a boolean
        ' literal, so terminated students are left out.
        If chkAvoidStudents.Checked Then qry &= " AND TerminationStatus=" & False
        qry &= " ORDER BY ClassNo,Name "
        If transObj Is Nothing Then
            dtStud = getDataTable(qry, conSchool)
        Else
            dtStud = getDataTable(qry, conSchool, transObj)
        End If
        ' Trial and tool detail rows are joined on TrialEntryDetId. The tool side is an INNER
        ' JOIN, so a trial detail with no tool row is not returned. The grade tables are LEFT
        ' JOINed, so a missing grade still returns the row with a null grade name.
        ' CStr(IIf(IsNull(...))) turns null marks into empty strings, so the grid always gets
        ' text.
        If cboOption.Enabled = False Then
            qry = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, " & _
                               "USATrialMarkEntryDet.Attendance, CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS TrialMark, " & _
                               "CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS TrialMarkInPer, USATrialMarkEntryDet.GradeId AS TrialGradeId, " & _
                               "USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, " & _
                               "CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription" & _
                               " FROM (USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN (USAToolMarkEntryDet LEFT JOIN " & _
                               "USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) " & _
                               "INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo" & _
                               " WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & "))"
        Else
            ' This variant also joins USAStudentOptions. It matches that table's course subject to
            ' the trial entry's course subject and filters on the chosen option subject, so only
            ' that option's students' marks are returned.
            qry = "SELECT USATrialMarkEntryDet.TrialEntryDetId, USAToolMarkEntryDet.ToolEntryDetId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, " & _
                               "CStr(IIf(IsNull(USATrialMarkEntryDet.Mark),"""",USATrialMarkEntryDet.Mark)) AS TrialMark, CStr(IIf(IsNull(USATrialMarkEntryDet.MarkInPer),"""",USATrialMarkEntryDet.MarkInPer)) AS TrialMarkInPer, " & _
                               "USATrialMarkEntryDet.GradeId AS TrialGradeId, USATrialMarkEntryDet.Description, USAGradeMaster.GradeName AS TrialGrade, USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USAToolMarkEntryDet.Mark),"""",USAToolMarkEntryDet.Mark)) AS ToolMark, CStr(IIf(IsNull(USAToolMarkEntryDet.MarkInPer),"""",USAToolMarkEntryDet.MarkInPer)) AS ToolPercentage, " & _
                               "USAToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGrade, USAToolMarkEntryDet.Description AS ToolDescription" & _
                               " FROM USATrialMarkEntry INNER JOIN ((((USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN " & _
                               "Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) INNER JOIN (USAToolMarkEntryDet LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON " & _
                               "(USAStudentOptions.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)" & _
                               " WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USAStudentOptions.SubjectId)=" & cboOption.SelectedValue & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & "))"
        End If

        If transObj Is Nothing Then
            dtTM = getDataTable(qry, conSchool)
        Else
            dtTM = getDataTable(qry, conSchool, transObj)
        End If
        ' If none of the listed students appear in the marks, the marks are thrown away and
        ' treated as "no entry". For example, students 101 and 102 against mark rows only for 205
        ' leave dtTM empty.
        Dim isMatched As Integer = 0
        If dtStud.Rows.Count > 0 And _
               dtTM.Rows.Count > 0 Then
            For i As Integer = 0 To dtStud.Rows.Count - 1
                ' The filter text has no quotes around the admission number, so it relies on
                ' AdmissionNo comparing as a number.
                If dtTM.Select("AdmissionNo = " & dtStud.Rows(i).Item("AdmissionNo")).Count > 0 Then
                    isMatched = 1
                    Exit For
                End If

            Next
            If isMatched = 0 Then
                dtTM.Rows.Clear()
            End If
        End If
        ' The flag is reset so that the criteria check below starts from no match.
        isMatched = 0

        ' Criteria rows are reached through their tool detail rows. The INNER JOIN on
        ' USACriteriaMarkEntryDet drops tool rows that have no criteria rows, while the grade
        ' stays optional through a LEFT JOIN.
        If cboOption.Enabled = False Then
            qry = "SELECT USATrialMarkEntryDet.AdmissionNo,USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId, " & _
                                   "USAToolMarkEntryDet.CourseSubjectTrialToolId,CSTR(IIF(ISNULL(USACriteriaMarkEntryDet.Mark),"""", USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, " & _
                                   "CSTR(IIF(ISNULL(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade" & _
                                   " FROM ((USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) INNER JOIN " & _
                                   "USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN " & _
                                   "USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId" & _
                                   " WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & "))"
        Else
            qry = "SELECT USATrialMarkEntryDet.AdmissionNo,USAToolMarkEntryDet.ToolEntryDetId, USACriteriaMarkEntryDet.CriteriaEntryDetId, USACriteriaMarkEntryDet.CourseSubjectToolCriteriaId, " & _
                                   "USAToolMarkEntryDet.CourseSubjectTrialToolId, CStr(IIf(IsNull(USACriteriaMarkEntryDet.Mark),"""",USACriteriaMarkEntryDet.Mark)) AS CriteriaMark, " & _
                                   "CStr(IIf(IsNull(USACriteriaMarkEntryDet.MarkInPer),"""",USACriteriaMarkEntryDet.MarkInPer)) AS CriteriaMarkInPer, USACriteriaMarkEntryDet.GradeId AS CriteriaGradeId, USAGradeMaster.GradeName AS CriteriaGrade" & _
                                   " FROM USATrialMarkEntry INNER JOIN ((USATrialMarkEntryDet INNER JOIN (USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) INNER JOIN " & _
                                   "(USAToolMarkEntryDet INNER JOIN (USACriteriaMarkEntryDet LEFT JOIN USAGradeMaster ON USACriteriaMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) ON " & _
                                   "(USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId) AND (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId)" & _
                                   " WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USATrialMarkEntry.TrialEntryId)=" & trialEntryId & ") AND ((USAStudentOptions.SubjectId)=" & cboOption.SelectedValue & "))"
        End If
        If transObj Is Nothing Then
            dtCriteriaMark = getDataTable(qry, conSchool)
        Else
            dtCriteriaMark = getDataTable(qry, conSchool, transObj)
        End If
        ' This is the same discard rule as for dtTM: criteria marks that belong to none of the
        ' listed students are cleared.
        If dtStud.Rows.Count > 0 And _
               dtCriteriaMark.Rows.Count > 0 Then
            For i As Integer = 0 To dtStud.Rows.Count - 1
                If dtCriteriaMark.Select("AdmissionNo = " & dtStud.Rows(i).Item("AdmissionNo")).Count > 0 Then
                    isMatched = 1
                    Exit For
                End If
            Next
            If isMatched = 0 Then
                dtCriteriaMark.Rows.Clear()
            End If
        End If
        isMatched = 0

        ' Tool marks with no criteria marks block the view. With trialEntryById not -1, having
        ' neither kind of mark also blocks it. In every other case the grid is loaded; for
        ' example, having both kinds of marks, or having neither with trialEntryById equal to -1,
        ' proceeds.
        If dtStud.Rows.Count > 0 Then
            If (dtTM.Rows.Count > 0 And dtCriteriaMark.Rows.Count = 0) Then
                initSet()
                uMsgE("Cannot View; Tool Mark entry already done")
                btnView.Focus()
                Return
            ElseIf (trialEntryById <> -1) And (dtTM.Rows.Count = 0 And dtCriteriaMark.Rows.Count = 0) Then 'no tool mark entry done but assessment mark entry in process
                initSet()
                uMsgE("Cannot View; Assessment Mark entry already done")
                btnView.Focus()
                Return
            End If

            ' Lock state from an earlier view is cleared so that permissions from a previous
            ' selection do not carry over.
            dtUserLck.Clear()
            dtToolLck.Clear()
            Tool = ""

            ' USAUserPower rows limit the user to certain tools. The option case adds SubjectId to
            ' the filter. The rows are fetched only when gLoginUserPowerId is not 1, so for that
            ' user dtUserLck stays empty and Tool stays empty.
            If cboOption.Enabled = True Then
                qry = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf &
                      "From USAUserPower" & vbCrLf &
                      "Where (((USAUserPower.UserId) = " & gLoginUserId & ") " &
                      "And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & _
                      ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ")" &
                      " And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                If gLoginUserPowerId <> 1 Then 'if user is not admin
                    If transObj Is Nothing Then
                        dtUserLck = getDataTable(qry, conSchool)
                    Else
                        dtUserLck = getDataTable(qry, conSchool, transObj)
                    End If
                End If
            Else
                qry = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf &
                      "From USAUserPower" & vbCrLf &
                      "Where (((USAUserPower.UserId) = " & gLoginUserId & ") " &
                      "And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & _
                      ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
                If gLoginUserPowerId <> 1 Then 'if user is not admin
                    If transObj Is Nothing Then
                        dtUserLck = getDataTable(qry, conSchool)
                    Else
                        dtUserLck = getDataTable(qry, conSchool, transObj)
                    End If
                End If
            End If
            ' Non-null ToolIds are joined into a comma list. For example, rows with ToolId 4, null
            ' and 7 give "4,7".
            If dtUserLck.Rows.Count > 0 Then
                For j As Integer = 0 To dtUserLck.Rows.Count - 1
                    If IsDBNull(dtUserLck.Rows(j).Item("ToolId")) = False Then
                        Tool &= If(Tool = "", String.Empty, ",") & dtUserLck.Rows(j).Item("ToolId").ToString
                    End If
                Next
            End If

            ' getToolDetails gets an empty string when no tool ids were collected and the comma
            ' list otherwise. Its result becomes dtToolLck.
            If Tool = "" Then
                dtToolLck = getToolDetails(transObj, "")
            Else
                dtToolLck = getToolDetails(transObj, Tool)
            End If
            getToolDetails(transObj, "")
            ' A cboPart.Tag equal to gcnstPart1Id selects fillGridDetails. Otherwise entryMethod
            ' "M" selects mark entry, and any other value selects grade entry. All three receive
            ' the same three tables and the transaction.
            If cboPart.Tag = gcnstPart1Id Then
                fillGridDetails(dtStud, dtTM, dtCriteriaMark, transObj)
            ElseIf entryMethod = "M" Then
                fillGridMarkEntry(dtStud, dtTM, dtCriteriaMark, transObj)
            Else
                fillGridGradeEntry(dtStud, dtTM, dtCriteriaMark, transObj)
            End If
            ' The freshly loaded grid counts as unchanged.
            valueChanged = False
        Else
            ' When no students match the filters, the form is reset and nothing is loaded.
            initSet()
            uMsgE("No data For specified condition")
            btnView.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The function has no declared return type, so it returns Object. It returns False at the
    ''' first student whose trial detail already has a USAToolMarkEntryDet row. It returns True when
    ''' that never happens and trialEntryById is not -1, including when dtToolMark is empty.
    ''' </summary>
    Private Function checkToolMarkEntryDone(ByVal dtStuds As DataTable, ByVal dtToolMark As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
        Dim dtAdmn As New DataTable
        Dim row() As DataRow
        Dim qry As String
        Dim semignore As Integer = 0
        If dtToolMark.Rows.Count > 0 Then
            ' ToTable(True, ...) keeps distinct admission numbers, so a student listed twice is
            ' queried once.
            dtAdmn = dtStuds.DefaultView.ToTable(True, "AdmissionNo")
            For i As Integer = 0 To dtAdmn.Rows.Count - 1
                ' Only the first matching mark row's TrialEntryDetId is checked for each student.
                row = dtToolMark.Select("AdmissionNo=" & dtAdmn.Rows(i).Item("AdmissionNo"))
                If row.Count > 0 Then
                    ' OleDb binds the ? placeholders by position, so the parameter name added
                    ' below has no effect on matching.
                    qry = "SELECT 1 FROM USAToolMarkEntryDet WHERE USAToolMarkEntryDet.TrialEntryDetId=?"
                    Dim cmd As OleDbCommand = New OleDbCommand(qry, conSchool, transObj)
                    cmd.Parameters.AddWithValue("@TrialEntryDetId", row(0).Item("TrialEntryDetId"))
                    ' ExecuteScalar returns Nothing when no row exists, which does not equal 1, so
                    ' the loop continues.
                    If cmd.ExecuteScalar = 1 Then
                        semignore = 1
                        Return False
                    End If
                End If
            Next
            ' Reaching this point means no student triggered the early False.
            If semignore = 0 And trialEntryById <> -1 Then
                Return True
            End If
        ElseIf trialEntryById <> -1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Columns are added without a type, so they are String columns, and every id, index and mark
    ''' stored in them is kept as text. These tables must be created before addRowToTool or
    ''' addRowToCriteria is called, or dtTools or dtCriterias is Nothing.
    ''' </summary>
    Private Sub initPaintTable()
        dtTools = New DataTable
        dtTools.Columns.Add("CourseSubjectTrialToolId")
        dtTools.Columns.Add("ToolName")
        dtTools.Columns.Add("ColIndex")
        dtTools.Columns.Add("NoOfColumns")
        dtTools.Columns.Add("TMark")

        dtCriterias = New DataTable
        dtCriterias.Columns.Add("CourseSubjectTrialToolId")
        dtCriterias.Columns.Add("CourseSubjectToolCriteriaId")
        dtCriterias.Columns.Add("CriteriaName")
        dtCriterias.Columns.Add("ColIndex")
        dtCriterias.Columns.Add("CMark")
    End Sub
    ''' <summary>
    ''' A blank row is appended and then filled through the last index. ColIndex and NoOfColumns
    ''' record where the tool's header starts in the grid and how many columns it spans.
    ''' </summary>
    Private Sub addRowToTool(ByVal id As Long, ByVal name As String, _
                             ByVal index As Integer, ByVal noOfColPaint As Integer, ByVal mark As Integer)
        dtTools.Rows.Add()
        dtTools.Rows(dtTools.Rows.Count - 1).Item("CourseSubjectTrialToolId") = id
        dtTools.Rows(dtTools.Rows.Count - 1).Item("ToolName") = name
        dtTools.Rows(dtTools.Rows.Count - 1).Item("ColIndex") = index
        dtTools.Rows(dtTools.Rows.Count - 1).Item("NoOfColumns") = noOfColPaint
        dtTools.Rows(dtTools.Rows.Count - 1).Item("TMark") = mark
    End Sub
    ''' <summary>
    ''' idT ties each criterion to its tool row in dtTools through CourseSubjectTrialToolId, and
    ''' ColIndex records the criterion's grid column.
    ''' </summary>
    Private Sub addRowToCriteria(ByVal idT As Long, ByVal idC As Long, ByVal name As String,
                                  ByVal index As Integer, ByVal mark As Integer)
        dtCriterias.Rows.Add()
        dtCriterias.Rows(dtCriterias.Rows.Count - 1).Item("CourseSubjectTrialToolId") = idT
        dtCriterias.Rows(dtCriterias.Rows.Count - 1).Item("CourseSubjectToolCriteriaId") = idC
        dtCriterias.Rows(dtCriterias.Rows.Count - 1).Item("CriteriaName") = name
        dtCriterias.Rows(dtCriterias.Rows.Count - 1).Item("ColIndex") = index
        dtCriterias.Rows(dtCriterias.Rows.Count - 1).Item("CMark") = mark
    End Sub

    ''' <summary>
    ''' The row index is stored in ColourRow and every cell of that row is painted light teal (RGB
    ''' 174, 242, 229). The colour of any previously painted row is left unchanged here.
    ''' </summary>
    Private Sub SetSelectionColor(ByVal rowIndex As Integer)
        With dgvCriteriaMarkEntry
            ColourRow = rowIndex
            For i As Integer = 0 To .Columns.Count - 1
                .Rows(rowIndex).Cells(i).Style.BackColor = Color.FromArgb(174, 242, 229)
            Next
        End With
    End Sub

End Class
