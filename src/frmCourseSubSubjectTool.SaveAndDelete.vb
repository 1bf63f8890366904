' Checks, saves and deletes the tool rows (tool, max mark, order, report-card flag) of the sub
' subject and trial picked in the combo boxes, using the rows entered in dgvCourseSubjectTool.
' isValidSave runs first and stops at the first failed check: partly filled grid rows, no tools at
' all, tool totals against the trial total, existing tool mark entries, then upload status. save
' and delete take the open OleDbTransaction and work through form fields shared with the form's
' other code, such as courseSubSubjectTrialId, SubSubTrialId, courseSubSubjectTrialToolId and
' strQry. A term value of -9999 switches save to a mode that writes the same tools for every term
' in cboTerm, while any other term replaces the tools of the single courseSubSubjectTrialId.
' btnView fills the grid and makes it read-only once tool marks have been entered.
Imports System.Data.OleDb

Partial Public Class frmCourseSubSubjectTool
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True, after showing a message and selecting the offending cell, when a row is only
    ''' partly filled. A row counts as started once any of its tool, max score, order or saved-id
    ''' cells holds a value, so rows left fully blank are ignored. Only the first problem found is
    ''' reported.
    ''' </summary>
    Private Function isGridEmpty() As Boolean
        For Each dr As DataGridViewRow In dgvCourseSubjectTool.Rows
            If maxScoreVisible Then
                If dr.Cells(cxToolId).Value <> Nothing Or dr.Cells(cxMaxScore).Value <> Nothing Or dr.Cells(cxSlOrder).Value <> Nothing Or dr.Cells(cxCourseSubToolId).Value <> Nothing Then
                    If dr.Cells(cxToolId).Value Is Nothing Then
                        uMsgE("Select Tool")
                        dgvCourseSubjectTool.ClearSelection()
                        dr.Cells(cxTool).Selected = True
                        dgvCourseSubjectTool.Focus()
                        isGridEmpty = True
                        Exit Function
                    ElseIf dr.Cells(cxMaxScore).Value Is Nothing Then
                        uMsgE("Enter Max.Mark")
                        dgvCourseSubjectTool.ClearSelection()
                        dr.Cells(cxMaxScore).Selected = True
                        dgvCourseSubjectTool.Focus()
                        isGridEmpty = True
                        Exit Function
                    ElseIf dr.Cells(cxMaxScore).Value = 0 Then
                        uMsgE("Enter valid Max.Mark")
                        dgvCourseSubjectTool.ClearSelection()
                        dr.Cells(cxMaxScore).Selected = True
                        dgvCourseSubjectTool.Focus()
                        isGridEmpty = True
                        Exit Function
                    ElseIf dr.Cells(cxSlOrder).Value Is Nothing Then
                        uMsgE("Enter Tool Order")
                        dgvCourseSubjectTool.ClearSelection()
                        dr.Cells(cxSlOrder).Selected = True
                        dgvCourseSubjectTool.Focus()
                        isGridEmpty = True
                        Exit Function
                    End If
                End If
            Else
                ' Without the max-score column only the tool and its order are required.
                If dr.Cells(cxToolId).Value <> Nothing Or dr.Cells(cxSlOrder).Value <> Nothing Or dr.Cells(cxCourseSubToolId).Value <> Nothing Then
                    If dr.Cells(cxToolId).Value Is Nothing Then
                        uMsgE("Select Tool")
                        dr.Cells(cxTool).Selected = True
                        dgvCourseSubjectTool.Focus()
                        isGridEmpty = True
                        Exit Function
                    ElseIf dr.Cells(cxSlOrder).Value Is Nothing Then
                        uMsgE("Enter Tool Order")
                        dr.Cells(cxSlOrder).Selected = True
                        dgvCourseSubjectTool.Focus()
                        isGridEmpty = True
                        Exit Function

                    End If
                End If
            End If
        Next
        ' Reached only when no started row lacks a required value.
        isGridEmpty = False
    End Function

    ''' <summary>
    ''' Returns True when no row has a tool in cxTool and stops at the first row that has one. With
    ''' zero grid rows the loop never runs and the result stays at the Boolean default, False.
    ''' </summary>
    Private Function gridNoData() As Boolean
        For rowCnt As Integer = 0 To dgvCourseSubjectTool.RowCount - 1 Step 1
            If dgvCourseSubjectTool.Rows(rowCnt).Cells(cxTool).Value <> Nothing Then
                gridNoData = False
                Exit For
            Else
                gridNoData = True
            End If
        Next

        If gridNoData = True Then
            gridNoData = True
        Else
            gridNoData = False
        End If

    End Function

    ''' <summary>
    ''' Returns True when any tool mark-entry detail row is joined to a tool of the chosen subject,
    ''' assessment and trial, for the sub subjects and terms listed in the combo Tags.
    ''' </summary>
    Private Function isExistinToolMarkEntry() As Boolean
        Dim oleDbCmd As New OleDbCommand
        Dim strSql As String

        ' These run before the query is built because the query uses cboTerm.Tag and
        ' cboSubSubject.Tag as lists inside IN (...).
        getTermId()
        getSubSubjectId()


        strSql = "SELECT 1 AS Expr1" & vbNewLine _
            & "FROM ((USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId) INNER JOIN USASubSubjectToolMarkEntryDet ON USACourseSubSubjectTrialTool.CourseSubSubjectTrialToolId = USASubSubjectToolMarkEntryDet.CourseSubSubjectTrialToolId" & vbNewLine _
            & "WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ")" & _
            " AND ((USACourseSubSubjectTrial.SubjectId) in (" & cboSubSubject.Tag & "))" & _
            " AND ((USACourseSubjectTrial.TermId) in (" & cboTerm.Tag & "))" & _
            " AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ")" & _
            " AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & "))"

        oleDbCmd = New OleDbCommand(strSql, conSchool)
        ' With no matching row the scalar is not 1, so the result is False.
        If oleDbCmd.ExecuteScalar = 1 Then
            isExistinToolMarkEntry = True
        Else
            isExistinToolMarkEntry = False
        End If
    End Function

    ''' <summary>
    ''' Runs each check in turn, and the first one that fails shows its message, moves focus and
    ''' returns False. The existing-mark and upload checks run last, so the database is queried only
    ''' when the grid itself passes.
    ''' </summary>
    Private Function isValidSave() As Boolean
        Dim toalToolMaxMark As Integer
        Dim toalTrialMaxMark As Integer

        '**** Calculate total tool max.mark of the subsubject
        '**** Calculate total max.mark of subsubject from CourseSubjectTrial
        '**** And check for the condition whether consider or not is tool max.mark is visible
        calc_Total()
        If maxScoreVisible Then
            toalToolMaxMark = Val(txtToolMaxMark.Text)
            toalTrialMaxMark = Val(txtMaxMark.Text)
        Else
            ' With the max-score column hidden both totals are 0, so neither total check below can
            ' fail.
            toalToolMaxMark = 0
            toalTrialMaxMark = 0
        End If


        If dgvCourseSubjectTool.Enabled = False Then
            uMsgE("No data to save")
            btnView.Focus()
            isValidSave = False
        ElseIf isGridEmpty() Then
            isValidSave = False
        ElseIf gridNoData() Then
            uMsgE("No data to save")
            dgvCourseSubjectTool.ClearSelection()
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = True
            dgvCourseSubjectTool.Focus()
            isValidSave = False
        ElseIf (cboTerm.SelectedValue <> -9999L And Val(toalToolMaxMark) < Val(toalTrialMaxMark)) Then
            uMsgE("Total max.score of tools of '" & _
                    cboSubSubject.Text & _
                    "' is not equal to max.score set to the assessment '" & _
                    cboTrial.Text & _
                    "' for this Sub subject")
            dgvCourseSubjectTool.Rows(0).Cells(cxMaxScore).Selected = True
            isValidSave = False
        ElseIf (cboTerm.SelectedValue <> -9999L And toalToolMaxMark > toalTrialMaxMark) Then
            uMsgE("Total exceeds the limit")
            dgvCourseSubjectTool.ClearSelection()
            dgvCourseSubjectTool.Rows(0).Cells(cxMaxScore).Selected = True
            dgvCourseSubjectTool.Focus()
            isValidSave = False
        ElseIf isExistinToolMarkEntry() Then
            uMsgE("Can't Save; Sub Subject Tool Mark Entry already done.")
            btnSave.Focus()
            isValidSave = False
        ElseIf validAllotment() = True Then
            uMsgE("Can't Save; Sub Subject already Uploaded.")
            btnView.Focus()
            isValidSave = False
        Else
            isValidSave = True
        End If
    End Function

    ''' <summary>
    ''' Finds the CourseSubSubjectTrialId that links the chosen assessment, subject and trial to one
    ''' sub subject and one term. Both are combo items whose "Id" column is read. If either Id is 0
    ''' the query is skipped and the Integer default 0 is returned.
    ''' </summary>
    Private Function getSubSubjectTrialId(Optional ByVal SubSubject As DataRowView = Nothing, Optional ByVal TermId As DataRowView = Nothing, Optional ByVal tranObj As OleDbTransaction = Nothing) As Integer
        Dim subSubjId As Long = Convert.ToInt64(SubSubject("Id"))
        Dim strTermId As Long = Convert.ToInt64(TermId("Id"))
        Dim dt As New DataTable
        If subSubjId <> 0 And strTermId <> 0 Then
            strQry = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId" & vbNewLine & _
                        "FROM USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId" & vbNewLine & _
                        "WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & _
                        ") AND ((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & _
                        ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & _
                        ") AND (USACourseSubSubjectTrial.SubjectId = " & subSubjId & ") AND (USACourseSubjectTrial.TermId = " & strTermId & "))"

            If tranObj Is Nothing Then
                getDataTable(strQry, conSchool)
            Else
                getDataTable(strQry, conSchool, tranObj)
            End If
            ' dt holds the rows read inside the caller's transaction. The first row's id becomes
            ' the result.
            dt = getDataTable(strQry, conSchool, tranObj)
            getSubSubjectTrialId = dt.Rows(0)("CourseSubSubjectTrialId")
        End If
    End Function

    ''' <summary>
    ''' Writes the grid's tools inside tranObj. If the subject already has a queued or
    ''' completed-but-not-downloaded online upload, it shows a message and returns without writing
    ''' anything.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)
        Dim hs As Hashtable
        Dim strWhere() As DataRow
        Dim oleCmd As New OleDbCommand
        Dim TrialToolMarkTot As Integer
        Dim cnt As Integer

        If strEssOnlineSchoolId <> "" Then
            If existEssConnect(cboSubject.SelectedValue, tranObj) Then
                uMsgE("Can't Save, mark entry already uploaded")
                Exit Sub
            End If
        End If

        ' In the -9999 term mode, every term in cboTerm from index 1 up gets the grid's tools.
        ' Existing tool rows are updated and missing ones are inserted, so nothing is deleted
        ' first.
        If cboTerm.SelectedValue = -9999L Then
            Dim dtCourseSubSubjectTrialToolAll As New DataTable
            cnt = 0
            ' Loads every tool row with its term once, so rows that already exist can be found in
            ' memory with DataTable.Select instead of querying for each row.
            strQry = "SELECT USACourseSubSubjectTrialTool.*, USACourseSubjectTrial.TermId" & vbNewLine & _
                         "FROM USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId"
            dtCourseSubSubjectTrialToolAll = New DataTable
            dtCourseSubSubjectTrialToolAll = getDataTable(strQry, conSchool, tranObj)

            ' One starting id is reserved and new rows take start + cnt. Example: a start of 500
            ' and three inserts give 500, 501 and 502 across all terms.
            courseSubSubjectTrialToolId = getNewUnreservedId("CourseSubSubjectTrialToolId", "USACourseSubSubjectTrialTool", conSchool, tranObj)

            For i As Integer = 1 To cboTerm.Items.Count - 1
                For rCnt As Integer = 0 To dgvCourseSubjectTool.Rows.Count - 1
                    ' The lookup uses the same sub subject and term for every row, so
                    ' SubSubTrialId is the same throughout one term.
                    SubSubTrialId = getSubSubjectTrialId(cboSubSubject.SelectedItem, cboTerm.Items(i), tranObj)
                    ' The first row without a tool ends the row loop for this term, so rows after
                    ' a blank one are not saved in this mode.
                    If Not IsDBNull(dgvCourseSubjectTool.Rows(rCnt).Cells(cxToolId).Value) And dgvCourseSubjectTool.Rows(rCnt).Cells(cxToolId).Value IsNot Nothing Then

                        hs = New Hashtable
                        strWhere = dtCourseSubSubjectTrialToolAll.Select("CourseSubSubjectTrialId=" & SubSubTrialId & " AND ToolId=" & dgvCourseSubjectTool.Rows(rCnt).Cells(cxToolId).Value)

                        If strWhere.Count > 0 Then

                            ' If the existing tool id is in dtSubjectToolId, only the order and
                            ' the report-card flag are written. Otherwise the trial, tool and max
                            ' mark are rewritten as well.
                            Dim drArr() As DataRow = dtSubjectToolId.Select("CourseSubSubjectTrialToolId=" & strWhere(0)("CourseSubSubjectTrialToolId"))

                            If drArr.Length = 0 Then
                                hs.Add("CourseSubSubjectTrialId", SubSubTrialId)
                                hs.Add("ToolId", dgvCourseSubjectTool.Rows(rCnt).Cells(cxToolId).Value)
                                If maxScoreVisible Then
                                    hs.Add("MaxMark", dgvCourseSubjectTool.Rows(rCnt).Cells(cxMaxScore).Value)
                                Else
                                    hs.Add("MaxMark", 0)
                                End If
                                hs.Add("ToolOrder", dgvCourseSubjectTool.Rows(rCnt).Cells(cxSlOrder).Value)
                            Else
                                hs.Add("ToolOrder", dgvCourseSubjectTool.Rows(rCnt).Cells(cxSlOrder).Value)
                            End If

                            hs.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked = True, strSQL("Y"), strSQL("N")))

                            ' The existing row's id is passed as the filter, so this write targets
                            ' that row.
                            saveRecords("USACourseSubSubjectTrialTool", hs, "CourseSubSubjectTrialToolId=" & strWhere(0)("CourseSubSubjectTrialToolId"), conSchool, tranObj)

                        Else
                            ' New rows get an explicit id and an empty filter.
                            hs.Add("CourseSubSubjectTrialToolId", courseSubSubjectTrialToolId + cnt)
                            cnt += 1
                            hs.Add("CourseSubSubjectTrialId", SubSubTrialId)
                            hs.Add("ToolId", dgvCourseSubjectTool.Rows(rCnt).Cells(cxToolId).Value)

                            If maxScoreVisible Then
                                hs.Add("MaxMark", dgvCourseSubjectTool.Rows(rCnt).Cells(cxMaxScore).Value)
                            Else
                                hs.Add("MaxMark", 0)
                            End If
                            hs.Add("ToolOrder", dgvCourseSubjectTool.Rows(rCnt).Cells(cxSlOrder).Value)

                            hs.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked = True, strSQL("Y"), strSQL("N")))

                            saveRecords("USACourseSubSubjectTrialTool", hs, "", conSchool, tranObj)
                        End If
                    Else
                        Exit For
                    End If
                Next

                ' After each term, the stored tool marks for that term's sub subject trial are
                ' summed. Throwing here makes the whole save fail, instead of returning quietly
                ' like the upload check above.
                strQry = "SELECT Sum(USACourseSubSubjectTrialTool.MaxMark) AS Expr1" & _
                   " FROM USACourseSubSubjectTrialTool" & _
                   " WHERE USACourseSubSubjectTrialTool.CourseSubSubjectTrialId=" & SubSubTrialId
                oleCmd = New OleDbCommand(strQry, conSchool, tranObj)
                TrialToolMarkTot = Val(oleCmd.ExecuteScalar)
                If Val(totTrialMaxMark) < TrialToolMarkTot Then
                    Throw New Exception("Total exceeds the limit")
                ElseIf TrialToolMarkTot < Val(totTrialMaxMark) Then
                    Throw New Exception("Total max.score of tools of '" & _
                    cboSubSubject.Text & _
                    "' is not equal to max.score set to the assessment '" & _
                    cboTrial.Text & _
                    "' for this subject")
                End If
            Next

            ' The single-term code below must not run after the all-terms mode.
            Exit Sub
        End If

        ' Removes every tool row of courseSubSubjectTrialId before the grid is written back, so
        ' the table ends up holding exactly the grid's tools. After the first pass
        ' isExistingRecord is False, so later passes delete nothing.
        For i As Integer = 0 To dtCourseSubTool.Rows.Count - 1
            If isExistingRecord("USACourseSubSubjectTrialTool", "CourseSubSubjectTrialId=" & courseSubSubjectTrialId, tranObj) Then
                deleteRecords("USACourseSubSubjectTrialTool", "CourseSubSubjectTrialId=" & courseSubSubjectTrialId, conSchool, tranObj)
            End If

        Next

        ' Unlike the all-terms mode, rows without a tool are skipped and the loop carries on.
        For rCnt As Integer = 0 To dgvCourseSubjectTool.Rows.Count - 1
            hs = New Hashtable
            If Not IsDBNull(dgvCourseSubjectTool.Rows(rCnt).Cells(cxToolId).Value) And dgvCourseSubjectTool.Rows(rCnt).Cells(cxToolId).Value IsNot Nothing Then
                hs.Add("CourseSubSubjectTrialId", courseSubSubjectTrialId)
                hs.Add("ToolId", dgvCourseSubjectTool.Rows(rCnt).Cells(cxToolId).Value)
                If maxScoreVisible = False Then
                    hs.Add("MaxMark", 0)
                Else
                    hs.Add("MaxMark", dgvCourseSubjectTool.Rows(rCnt).Cells(cxMaxScore).Value)
                End If
                hs.Add("ToolOrder", dgvCourseSubjectTool.Rows(rCnt).Cells(cxSlOrder).Value)

                ' A fresh id is reserved for each inserted row, inside the same transaction as the
                ' insert.
                courseSubSubjectTrialToolId = getNewUnreservedId("CourseSubSubjectTrialToolId", "USACourseSubSubjectTrialTool", conSchool, tranObj)
                hs.Add("CourseSubSubjectTrialToolId", courseSubSubjectTrialToolId)
                hs.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked = True, strSQL("Y"), strSQL("N")))
                saveRecords("USACourseSubSubjectTrialTool", hs, "", conSchool, tranObj)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Clears the grid and the totals and moves the user back to picking a trial, ready for the
    ''' next entry.
    ''' </summary>
    Private Sub saverefresh()
        initGrid()
        cboTrial.SelectedValue = -99999
        txtMaxMark.Text = ""
        txtToolMaxMark.Text = ""
        chkbxshowinReportCard.Checked = False
        cboTrial.Focus()
    End Sub

    ''' <summary>
    ''' Allows a delete only after a view has loaded a saved sub subject trial (SubSubTrialId in the
    ''' all-terms mode, courseSubSubjectTrialId otherwise) whose grid shows saved tools, with no
    ''' tool marks entered and no upload done.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If blView = False Then
            uMsgE("No data to delete")
            cboSection.Focus()
            isValidDelete = False
        ElseIf cboTerm.SelectedValue = -9999L And SubSubTrialId = -1 Then
            uMsgE("No data to delete")
            cboSection.Focus()
            isValidDelete = False
        ElseIf cboTerm.SelectedValue <> -9999L And courseSubSubjectTrialId = -1 Then
            uMsgE("No data to delete")
            cboSection.Focus()
            isValidDelete = False

        ElseIf gridNoDataDelete() Then
            uMsgE("No data to delete")
            dgvCourseSubjectTool.ClearSelection()
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = True
            dgvCourseSubjectTool.Focus()
            isValidDelete = False
        ElseIf isExistinToolMarkEntry() Then
            uMsgE("Can't Delete; Sub Subject Tool Mark Entry already done.")
            btnView.Focus()
            isValidDelete = False
        ElseIf validAllotment() = True Then
            uMsgE("Can't Delete; Sub Subject already Uploaded.")
            btnView.Focus()
            isValidDelete = False
        Else
            isValidDelete = True
        End If
    End Function
    ''' <summary>
    ''' Returns True when USAUploadMark has a row with UploadStatus 'Y' for the chosen subject and
    ''' sub subject. Trial and term are not part of the filter.
    ''' </summary>
    Private Function validAllotment()
        Dim LstRows As Integer = 0
        Dim sqlText As String = "SELECT USAUploadMark.UploadId, USAUploadMark.CourseSubjectId, USAUploadMark.SubSubjectId, USAUploadMark.UploadStatus, USAUploadMark.TrialId, USAUploadMark.TermId
                            FROM USAUploadMark
                            WHERE (((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USAUploadMark.SubSubjectId)=" & cboSubSubject.SelectedValue & ") AND ((USAUploadMark.UploadStatus)='Y'))"
        Dim dt As New DataTable
        dt = getDataTable(sqlText, conSchool)
        If dt.Rows.Count > 0 Then
            LstRows = 1
        End If

        If LstRows = 1 Then
            validAllotment = True
        Else
            validAllotment = False
        End If

    End Function
    ''' <summary>
    ''' Returns True when no grid row carries a saved tool id in cxCourseSubToolId, meaning nothing
    ''' stored is shown. With zero rows the result stays False.
    ''' </summary>
    Private Function gridNoDataDelete() As Boolean
        For rowCnt As Integer = 0 To dgvCourseSubjectTool.RowCount - 1 Step 1
            If dgvCourseSubjectTool.Rows(rowCnt).Cells(cxCourseSubToolId).Value <> Nothing Then
                gridNoDataDelete = False
                Exit For
            Else
                gridNoDataDelete = True
            End If
        Next

        If gridNoDataDelete = True Then
            gridNoDataDelete = True
        Else
            gridNoDataDelete = False
        End If
    End Function

    ''' <summary>
    ''' Removes every tool of courseSubSubjectTrialId in one statement, unless an online upload is
    ''' still pending, in which case it returns without deleting.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        If strEssOnlineSchoolId <> "" Then
            If existEssConnect(cboSubject.SelectedValue, tranObj) Then
                uMsgE("Can't Delete, mark entry already uploaded")
                Exit Sub
            End If
        End If

        deleteRecords("USACourseSubSubjectTrialTool", "CourseSubSubjectTrialId=" & courseSubSubjectTrialId, conSchool, tranObj)
    End Sub


    ''' <summary>
    ''' Records in isExistinToolMarkEntryStatus that tool marks already exist and locks the form's
    ''' controls.
    ''' </summary>
    Private Sub MarkEntryExists()
        If isExistinToolMarkEntry() Then
            isExistinToolMarkEntryStatus = True
            DisableControls()
            btnSave.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when an online upload for this subject, sub subject, term and trial is either
    ''' QUEUED, or COMPLETED with DownloadStatus 'N'. Any other status, or no row at all, leaves the
    ''' Boolean default False.
    ''' </summary>
    Private Function existEssConnect(ByVal courseSubjectId As Long, Optional ByVal sqlTran As OleDbTransaction = Nothing) As Boolean
        Dim eSSOnlineDt As New DataTable
        Dim ExistUploadStatus As Boolean = False

        ' Here cboTerm.Tag is compared with "=", so this check expects it to hold a single term
        ' id.
        eSSOnlineDt = getDataTable("Select * From USAUploadMarkEntryeSSOnline WHERE USAUploadMarkEntryeSSOnline.CourseSubjectId= " & courseSubjectId & " AND USAUploadMarkEntryeSSOnline.SubSubjectId=" & cboSubSubject.SelectedValue _
                    & " AND USAUploadMarkEntryeSSOnline.TermId =" & cboTerm.Tag _
                    & " AND USAUploadMarkEntryeSSOnline.TrialId IN( " & cboTrial.SelectedValue & ")", conSchool, sqlTran)
        If eSSOnlineDt.Rows.Count > 0 Then
            Dim drQueued() As DataRow = eSSOnlineDt.Select("UploadStatus='QUEUED'")
            Dim drCompleted() As DataRow = eSSOnlineDt.Select("UploadStatus='COMPLETED' And DownloadStatus='N'")
            If drQueued.Length > 0 Then
                ExistUploadStatus = True
            ElseIf drCompleted.Length > 0 Then
                ExistUploadStatus = True
            End If
        End If

        If ExistUploadStatus Then
            existEssConnect = True
        End If

    End Function

    ''' <summary>
    ''' Any error raised while the form sets itself up is passed to errorTrap instead of closing the
    ''' form.
    ''' </summary>
    Private Sub frmCourseSubSubjectTool_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                initItemGrid()
                viewData()
                ' The read-only switch is set only for a single term. In the -9999 mode the grid
                ' keeps its previous ReadOnly setting.
                If Not cboTerm.SelectedValue = -9999L Then
                    If isExistinToolMarkEntry() Then
                        dgvCourseSubjectTool.ReadOnly = True
                    Else
                        dgvCourseSubjectTool.ReadOnly = False
                    End If
                End If
                ' Focus goes to the first row's tool cell so entry can start there straight away.
                dgvCourseSubjectTool.ClearSelection()
                dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = True
                dgvCourseSubjectTool.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
