' Records upload markers in the USAUploadMark table and reads the tool and criteria setup for the
' form's current courseSubjectTrialId. The two save methods each build a Hashtable of column
' values, take a fresh UploadId from getNewUnreservedId and pass the row to saveRecords with the
' caller's OleDbTransaction, so they must run while that transaction is open. The two query
' functions store their result in the form-level dt field before returning it. columnsNeeded then
' takes the tool table and the criteria table and counts, for each tool row, the criteria rows
' that share its CourseSubjectTrialToolId.
Imports System.Data.OleDb

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes exactly one row per call. The branch decides which of SubjectId and SubSubjectId
    ''' carries a value: optSubId &gt; 0 fills SubjectId, otherwise SubSubjectId &gt; 0 fills
    ''' SubSubjectId, otherwise both are null. ToolId is null in every branch. Example: optSubId = 0
    ''' and SubSubjectId = 5 give SubjectId null and SubSubjectId 5.
    ''' </summary>
    Private Sub SaveIfUploaded(ByVal tranObj As OleDbTransaction)
        Dim htAddUpdVal As Hashtable = New Hashtable
        Dim UploadId As Integer = 0
        If optSubId > 0 Then
            UploadId = 0
            ' The id lookup is passed Nothing rather than tranObj, so it does not run on the
            ' caller's transaction, while the insert below does.
            UploadId = getNewUnreservedId("UploadId", "USAUploadMark", conSchool, Nothing)
            htAddUpdVal.Add("UploadId", UploadId)
            htAddUpdVal.Add("DivisionId", divisionId)
            htAddUpdVal.Add("CourseSubjectId", courseSubid)
            htAddUpdVal.Add("SubjectId", optSubId)
            htAddUpdVal.Add("TermId", cboTerm.SelectedValue)
            htAddUpdVal.Add("TrialId", cboTrial.SelectedValue)
            htAddUpdVal.Add("UploadStatus", strSQL("Y"))
            htAddUpdVal.Add("ToolId", DBNull.Value)
            htAddUpdVal.Add("UserId", userId)
            htAddUpdVal.Add("SubSubjectId", DBNull.Value)
            saveRecords("USAUploadMark", htAddUpdVal, "", conSchool, tranObj)
            htAddUpdVal.Clear()

        ElseIf SubSubjectId > 0 Then
            UploadId = 0
            UploadId = getNewUnreservedId("UploadId", "USAUploadMark", conSchool, Nothing)
            htAddUpdVal.Add("UploadId", UploadId)
            htAddUpdVal.Add("DivisionId", divisionId)
            htAddUpdVal.Add("CourseSubjectId", courseSubid)
            htAddUpdVal.Add("SubjectId", DBNull.Value)
            htAddUpdVal.Add("TermId", cboTerm.SelectedValue)
            htAddUpdVal.Add("TrialId", cboTrial.SelectedValue)
            htAddUpdVal.Add("UploadStatus", strSQL("Y"))
            htAddUpdVal.Add("ToolId", DBNull.Value)
            htAddUpdVal.Add("UserId", userId)
            htAddUpdVal.Add("SubSubjectId", SubSubjectId)
            saveRecords("USAUploadMark", htAddUpdVal, "", conSchool, tranObj)
        Else
            UploadId = 0
            UploadId = getNewUnreservedId("UploadId", "USAUploadMark", conSchool, Nothing)
            htAddUpdVal.Add("UploadId", UploadId)
            htAddUpdVal.Add("DivisionId", divisionId)
            htAddUpdVal.Add("CourseSubjectId", courseSubid)
            htAddUpdVal.Add("SubjectId", DBNull.Value)
            htAddUpdVal.Add("TermId", cboTerm.SelectedValue)
            htAddUpdVal.Add("TrialId", cboTrial.SelectedValue)
            htAddUpdVal.Add("UploadStatus", strSQL("Y"))
            htAddUpdVal.Add("ToolId", DBNull.Value)
            htAddUpdVal.Add("UserId", userId)
            htAddUpdVal.Add("SubSubjectId", DBNull.Value)
            saveRecords("USAUploadMark", htAddUpdVal, "", conSchool, tranObj)
        End If

    End Sub
    ''' <summary>
    ''' Writes one row for each entry in list, using the entry as ToolId; an empty list writes
    ''' nothing. optSubId &gt; 0 fills SubjectId, otherwise SubjectId is null. SubSubjectId is null
    ''' in both branches, unlike SaveIfUploaded. Example: list {3, 7} with optSubId = 2 gives two
    ''' rows with ToolId 3 and 7, both with SubjectId 2, each with its own UploadId.
    ''' </summary>
    Private Sub SaveTempIfUploaded(ByVal tranObj As OleDbTransaction)
        Dim htAddUpdVal As Hashtable = New Hashtable
        Dim UploadId As Integer = 0

        If optSubId > 0 Then
            If list.Count > 0 Then
                For Each i As Integer In list
                    UploadId = 0
                    ' A new id is fetched on each pass so every tool row gets its own UploadId.
                    UploadId = getNewUnreservedId("UploadId", "USAUploadMark", conSchool, Nothing)
                    htAddUpdVal.Add("UploadId", UploadId)
                    htAddUpdVal.Add("DivisionId", divisionId)
                    htAddUpdVal.Add("CourseSubjectId", courseSubid)
                    htAddUpdVal.Add("SubjectId", optSubId)
                    htAddUpdVal.Add("TermId", cboTerm.SelectedValue)
                    htAddUpdVal.Add("TrialId", cboTrial.SelectedValue)
                    htAddUpdVal.Add("UploadStatus", strSQL("Y"))
                    htAddUpdVal.Add("ToolId", i)
                    htAddUpdVal.Add("UserId", userId)
                    htAddUpdVal.Add("SubSubjectId", DBNull.Value)
                    saveRecords("USAUploadMark", htAddUpdVal, "", conSchool, tranObj)
                    ' Clearing is required here because Hashtable.Add throws on a key that is
                    ' already present, so without it the second pass would fail on "UploadId".
                    htAddUpdVal.Clear()
                Next
            End If

        Else
            If list.Count > 0 Then
                For Each i As Integer In list
                    UploadId = 0
                    UploadId = getNewUnreservedId("UploadId", "USAUploadMark", conSchool, Nothing)
                    htAddUpdVal.Add("UploadId", UploadId)
                    htAddUpdVal.Add("DivisionId", divisionId)
                    htAddUpdVal.Add("CourseSubjectId", courseSubid)
                    htAddUpdVal.Add("SubjectId", DBNull.Value)
                    htAddUpdVal.Add("TermId", cboTerm.SelectedValue)
                    htAddUpdVal.Add("TrialId", cboTrial.SelectedValue)
                    htAddUpdVal.Add("UploadStatus", strSQL("Y"))
                    htAddUpdVal.Add("ToolId", i)
                    htAddUpdVal.Add("UserId", userId)
                    htAddUpdVal.Add("SubSubjectId", DBNull.Value)
                    saveRecords("USAUploadMark", htAddUpdVal, "", conSchool, tranObj)
                    htAddUpdVal.Clear()
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the trial's tools with their MaxMark, sorted by ToolOrder. In VB a Nothing string
    ''' compares equal to "", so omitting the argument returns every tool. Any other value is pasted
    ''' unchanged inside IN(...), so it must be a comma-separated list of CourseSubjectTrialToolId
    ''' values, for example "4,9".
    ''' </summary>
    Private Function getToolDetails(Optional ByVal TempCouSubTrTool As String = Nothing, Optional ByVal transObj As OleDbTransaction = Nothing) As DataTable
        Dim strsql As String = String.Empty

        If TempCouSubTrTool = "" Then
            strsql = "Select USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolId, USAToolMaster.ToolName,MaxMark " & _
                "From USAToolMaster INNER Join USACourseSubjectTrialTool On USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " & _
                "Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ")) " & _
                "Order By USACourseSubjectTrialTool.ToolOrder "
        Else
            strsql = "Select USACourseSubjectTrialTool.CourseSubjectTrialToolId, USAToolMaster.ToolId, USAToolMaster.ToolName,MaxMark " & _
                     "From USAToolMaster INNER Join USACourseSubjectTrialTool On USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " & _
                     "Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ")) " & _
                     "And USACourseSubjectTrialTool.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & ") " & _
                     "Order By USACourseSubjectTrialTool.ToolOrder "
        End If

        ' Both branches assign the form-level dt, so the returned table is the same object that
        ' field holds until the next query replaces it.
        If transObj Is Nothing Then
            dt = getDataTable(strsql, conSchool, Nothing)
        Else
            dt = getDataTable(strsql, conSchool, transObj)
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Uses the same filtering rules as getToolDetails, with one criteria row per tool and
    ''' criterion, sorted by CriteriaOrder. Each row keeps its CourseSubjectTrialToolId, which
    ''' columnsNeeded uses to match criteria to tools.
    ''' </summary>
    Private Function getCriteriaDetails(Optional ByVal TempCouSubTrTool As String = Nothing, Optional ByVal transObj As OleDbTransaction = Nothing) As DataTable
        Dim strsql As String = String.Empty

        If TempCouSubTrTool = "" Then
            strsql = "Select  USACourseSubjectTrialTool.CourseSubjectTrialToolId, " & _
                "USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACriteriaMaster.CriteriaName, " & _
                "USACourseSubjectToolCriteria.CriteriaId, USACourseSubjectToolCriteria.MaxMark " & _
                "From USACriteriaMaster INNER Join (USACourseSubjectTrialTool INNER Join USACourseSubjectToolCriteria " & _
                "On USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) " & _
                "On USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId " & _
                "Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ")) " & _
                "Order By USACourseSubjectToolCriteria.CriteriaOrder "
        Else
            strsql = "Select  USACourseSubjectTrialTool.CourseSubjectTrialToolId, " & _
                "USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACriteriaMaster.CriteriaName, " & _
                "USACourseSubjectToolCriteria.CriteriaId, USACourseSubjectToolCriteria.MaxMark " & _
                "From USACriteriaMaster INNER Join (USACourseSubjectTrialTool INNER Join USACourseSubjectToolCriteria " & _
                "On USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) " & _
                "On USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId " & _
                "Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ") " & _
                "And USACourseSubjectTrialTool.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & ")) " & _
                "Order By USACourseSubjectToolCriteria.CriteriaOrder "
        End If

        If transObj Is Nothing Then
            dt = getDataTable(strsql, conSchool, Nothing)
        Else
            dt = getDataTable(strsql, conSchool, transObj)
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Changes dttool in place and returns the same table. Columns.Add with only a name creates a
    ''' String column, so the counts are stored as text. Calling this twice on one table fails
    ''' because the "NoOfColumns" column already exists. The nested loops make tools × criteria
    ''' comparisons.
    ''' </summary>
    Private Function columnsNeeded(ByVal dttool As DataTable, ByVal dtcriteria As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing) As DataTable
        Dim strsql As String = String.Empty
        Dim totalcolumn As Integer
        dttool.Columns.Add("NoOfColumns")
        For i As Integer = 0 To dttool.Rows.Count - 1
            totalcolumn = 0
            dttool.Rows(i).Item("NoOfColumns") = totalcolumn

            For j As Integer = 0 To dtcriteria.Rows.Count - 1

                ' The ids are compared as Object values with late binding. Example: a tool row
                ' with id 12 and criteria rows with ids 12, 12 and 15 gives NoOfColumns 2.
                If dttool.Rows(i).Item("CourseSubjectTrialToolId") = dtcriteria.Rows(j).Item("CourseSubjectTrialToolId") Then

                    totalcolumn = totalcolumn + 1
                End If
            Next

            ' The count is written only after all criteria rows are scanned; a tool with no
            ' matching criteria keeps 0.
            dttool.Rows(i).Item("NoOfColumns") = totalcolumn
        Next
        Return dttool
    End Function

End Class
