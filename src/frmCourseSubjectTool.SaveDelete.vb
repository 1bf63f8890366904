' Saves and deletes the tool rows of a course subject's assessment, and handles the form's load,
' view, save and delete buttons. btnSave_Click loads dtSubjectToolId and the trial ids, validates,
' then runs save inside one OleDb transaction on conSchool and commits or rolls back;
' btnDelete_Click does the same with isValidDelete and delete. When cboTerm holds -9999, the
' writes spread over the per-term trial ids courseSubTrialTerm1Id to courseSubTrialTerm3Id,
' otherwise they go to the single courseSubTrialId. Both writers first refuse when existEssConnect
' finds a queued, or completed but undownloaded, online upload for the subject.
Option Explicit On


Imports System.Data.OleDb
Imports System.Collections
Imports System.Data

Partial Public Class frmCourseSubjectTool
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Writes one USACourseSubjectTrialTool row per grid row that has a tool id, as an insert or an
    ''' update. It needs dtSubjectToolId and the trial id fields loaded by the caller and an open
    ''' tranObj; any exception it throws is left to btnSave_Click, which rolls the transaction back.
    ''' </summary>
    Private Sub save(ByVal tranObj As OleDbTransaction)
        Dim sqlcmd As New OleDb.OleDbCommand
        Dim htCourseSubTrialTool As Hashtable
        Dim maxmark As Integer

        ' The online check runs only when strEssOnlineSchoolId is non-empty; Exit Sub returns
        ' normally, so the caller still commits an empty transaction and runs saverefresh.
        If (strEssOnlineSchoolId <> "") Then
            If (existEssConnect(CLng(cboSubject.SelectedValue), tranObj)) Then
                uMsgE("Can't Save, mark entry already uploaded")
                Exit Sub
            End If
        End If


        ' With the -9999 selection each grid row is written once for each term whose trial id is
        ' not -1.
        If (cboTerm.SelectedValue = -9999L) Then

            Dim rowArr1() As DataRow
            Dim rowArr2() As DataRow
            Dim rowArr3() As DataRow
            Dim dtSubTrialToolId As New DataTable
            ' Every tool row of every trial is read once inside the transaction and then filtered
            ' in memory per grid row, so rows inserted during the loops below are not in this
            ' snapshot.
            strQry = "SELECT USACourseSubjectTrialTool.*, USACourseSubjectTrial.TermId FROM USACourseSubjectTrial
                      INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId"
            dtSubTrialToolId = New DataTable
            dtSubTrialToolId = getDataTable(strQry, conSchool, tranObj)


            ' Term index 0, 1 and 2 map to courseSubTrialTerm1Id, courseSubTrialTerm2Id and
            ' courseSubTrialTerm3Id in turn.
            For intTerm As Integer = 0 To 2

                For j As Integer = 0 To dgvCourseSubjectTool.Rows.Count - 1
                    ' The Else branch of this test ends the row loop at the first row without a
                    ' tool id, so later rows are not saved for that term; the single-term branch
                    ' below skips such rows instead.
                    If Not IsDBNull(dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value) And dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value IsNot Nothing Then
                        htCourseSubTrialTool = New Hashtable

                        If (intTerm = 0) Then

                            If courseSubTrialTerm1Id <> -1 Then

                                ' Looks up the existing row by trial and tool; for trial 12 and
                                ' tool 5 the filter is "CourseSubjectTrialId=12 AND ToolId=5". A
                                ' match takes the update branch, no match the insert branch.
                                rowArr1 = dtSubTrialToolId.Select("CourseSubjectTrialId=" & courseSubTrialTerm1Id & " AND ToolId=" & dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                                If rowArr1.Count > 0 Then 'Update
                                    ' When the matched row id is present in dtSubjectToolId, only
                                    ' ToolOrder and the report-card flag are rewritten; otherwise
                                    ' trial, tool and MaxMark are rewritten as well.
                                    If dtSubjectToolId.Select("CourseSubjectTrialToolId=" & rowArr1(0)("CourseSubjectTrialToolId")).Length = 0 Then
                                        htCourseSubTrialTool.Add("CourseSubjectTrialId", courseSubTrialTerm1Id)
                                        htCourseSubTrialTool.Add("ToolId", dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                                        ' MaxMark is stored as 0 whenever maxScoreVisible is off,
                                        ' whatever the grid cell holds.
                                        If maxScoreVisible Then
                                            htCourseSubTrialTool.Add("MaxMark", dgvCourseSubjectTool.Rows(j).Cells(cxMaxScore).Value)
                                        Else
                                            htCourseSubTrialTool.Add("MaxMark", 0)
                                        End If
                                        htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                                    Else
                                        htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                                    End If

                                    ' The report-card flag comes from the single checkbox, so
                                    ' every tool row saved in one call gets the same Y or N.
                                    htCourseSubTrialTool.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked, strSQL("Y"), strSQL("N")))
                                    ' The condition string carries the matched row's id, which is
                                    ' what makes this call an update.
                                    saveRecords("USACourseSubjectTrialTool", htCourseSubTrialTool, "CourseSubjectTrialToolId=" & rowArr1(0)("CourseSubjectTrialToolId"), conSchool, tranObj)

                                Else 'Save

                                    ' The new id is taken inside the transaction;
                                    ' courseSubTrialToolId is overwritten on every insert, so it
                                    ' holds only the last one.
                                    courseSubTrialToolId = getNewUnreservedId("CourseSubjectTrialToolId", "USACourseSubjectTrialTool", conSchool, tranObj)
                                    htCourseSubTrialTool.Add("CourseSubjectTrialToolId", courseSubTrialToolId)
                                    htCourseSubTrialTool.Add("CourseSubjectTrialId", courseSubTrialTerm1Id)
                                    htCourseSubTrialTool.Add("ToolId", dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                                    If maxScoreVisible Then
                                        htCourseSubTrialTool.Add("MaxMark", dgvCourseSubjectTool.Rows(j).Cells(cxMaxScore).Value)
                                    Else
                                        htCourseSubTrialTool.Add("MaxMark", 0)
                                    End If
                                    htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                                    htCourseSubTrialTool.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked, strSQL("Y"), strSQL("N")))
                                    ' The empty condition string, unlike the id condition in the
                                    ' update branch, marks this call as the insert.
                                    saveRecords("USACourseSubjectTrialTool", htCourseSubTrialTool, "", conSchool, tranObj)
                                End If
                            End If


                        ElseIf (intTerm = 1) Then

                            ' Same steps as the first term, against courseSubTrialTerm2Id.
                            If courseSubTrialTerm2Id <> -1 Then

                                rowArr2 = dtSubTrialToolId.Select("CourseSubjectTrialId=" & courseSubTrialTerm2Id & " AND ToolId=" & dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                                If rowArr2.Count > 0 Then 'Update
                                    If dtSubjectToolId.Select("CourseSubjectTrialToolId=" & rowArr2(0)("CourseSubjectTrialToolId")).Length = 0 Then
                                        htCourseSubTrialTool.Add("CourseSubjectTrialId", courseSubTrialTerm2Id)
                                        htCourseSubTrialTool.Add("ToolId", dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                                        If maxScoreVisible Then
                                            htCourseSubTrialTool.Add("MaxMark", dgvCourseSubjectTool.Rows(j).Cells(cxMaxScore).Value)
                                        Else
                                            htCourseSubTrialTool.Add("MaxMark", 0)
                                        End If
                                        htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                                    Else
                                        htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                                    End If
                                    htCourseSubTrialTool.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked, strSQL("Y"), strSQL("N")))
                                    saveRecords("USACourseSubjectTrialTool", htCourseSubTrialTool, "CourseSubjectTrialToolId=" & rowArr2(0)("CourseSubjectTrialToolId"), conSchool, tranObj)

                                Else 'Save

                                    courseSubTrialToolId = getNewUnreservedId("CourseSubjectTrialToolId", "USACourseSubjectTrialTool", conSchool, tranObj)
                                    htCourseSubTrialTool.Add("CourseSubjectTrialToolId", courseSubTrialToolId)
                                    htCourseSubTrialTool.Add("CourseSubjectTrialId", courseSubTrialTerm2Id)
                                    htCourseSubTrialTool.Add("ToolId", dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                                    If maxScoreVisible Then
                                        htCourseSubTrialTool.Add("MaxMark", dgvCourseSubjectTool.Rows(j).Cells(cxMaxScore).Value)
                                    Else
                                        htCourseSubTrialTool.Add("MaxMark", 0)
                                    End If
                                    htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                                    htCourseSubTrialTool.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked, strSQL("Y"), strSQL("N")))
                                    saveRecords("USACourseSubjectTrialTool", htCourseSubTrialTool, "", conSchool, tranObj)
                                End If
                            End If


                        Else
                            ' Same steps as the first term, against courseSubTrialTerm3Id.
                            If courseSubTrialTerm3Id <> -1 Then

                                rowArr3 = dtSubTrialToolId.Select("CourseSubjectTrialId=" & courseSubTrialTerm3Id & " AND ToolId=" & dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                                If rowArr3.Count > 0 Then 'Update
                                    If dtSubjectToolId.Select("CourseSubjectTrialToolId=" & rowArr3(0)("CourseSubjectTrialToolId")).Length = 0 Then
                                        htCourseSubTrialTool.Add("CourseSubjectTrialId", courseSubTrialTerm3Id)
                                        htCourseSubTrialTool.Add("ToolId", dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                                        If maxScoreVisible Then
                                            htCourseSubTrialTool.Add("MaxMark", dgvCourseSubjectTool.Rows(j).Cells(cxMaxScore).Value)
                                        Else
                                            htCourseSubTrialTool.Add("MaxMark", 0)
                                        End If
                                        htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                                    Else
                                        htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                                    End If
                                    htCourseSubTrialTool.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked, strSQL("Y"), strSQL("N")))
                                    saveRecords("USACourseSubjectTrialTool", htCourseSubTrialTool, "CourseSubjectTrialToolId=" & rowArr3(0)("CourseSubjectTrialToolId"), conSchool, tranObj)

                                Else 'Save

                                    courseSubTrialToolId = getNewUnreservedId("CourseSubjectTrialToolId", "USACourseSubjectTrialTool", conSchool, tranObj)
                                    htCourseSubTrialTool.Add("CourseSubjectTrialToolId", courseSubTrialToolId)
                                    htCourseSubTrialTool.Add("CourseSubjectTrialId", courseSubTrialTerm3Id)
                                    htCourseSubTrialTool.Add("ToolId", dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                                    If maxScoreVisible Then
                                        htCourseSubTrialTool.Add("MaxMark", dgvCourseSubjectTool.Rows(j).Cells(cxMaxScore).Value)
                                    Else
                                        htCourseSubTrialTool.Add("MaxMark", 0)
                                    End If
                                    htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                                    htCourseSubTrialTool.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked, strSQL("Y"), strSQL("N")))
                                    saveRecords("USACourseSubjectTrialTool", htCourseSubTrialTool, "", conSchool, tranObj)
                                End If
                            End If
                        End If
                    Else
                        Exit For
                    End If
                Next

            Next


            ' The sum check covers only the first two term indexes. It runs after all writes, so
            ' each sum includes the rows just written, and a thrown exception undoes them through
            ' the rollback in btnSave_Click.
            If maxScoreVisible Then
                For intTerm As Integer = 0 To 1
                    'Checking max mark in each term
                    maxmark = 0

                    If intTerm = 0 Then
                        If courseSubTrialTerm1Id <> -1 Then
                            strQry = "SELECT Sum(USACourseSubjectTrialTool.MaxMark) AS Expr1 " &
                                     "FROM USACourseSubjectTrialTool " &
                                     "WHERE USACourseSubjectTrialTool.CourseSubjectTrialId=" & courseSubTrialTerm1Id

                            sqlcmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                            ' The scalar sum goes through Val and then CInt before it is compared.
                            maxmark = CInt(Val(sqlcmd.ExecuteScalar))
                            ' With totTrialMaxMark "50", a sum of 55 throws "Total exceeds the
                            ' limit". A sum of 40 throws the not-equal message only when
                            ' cboPart.Text equals gcnstPart1, and passes otherwise.
                            If (Val(totTrialMaxMark) < maxmark) Then
                                Throw New Exception("Total exceeds the limit")
                            Else
                                If (cboPart.Text = gcnstPart1 And maxmark < Val(totTrialMaxMark)) Then
                                    Throw New Exception("Total max.score of tools of '" & cboSubject.Text & "' is not equal to max.score set to the assessment '" & cboTrial.Text & "' for this subject")
                                End If
                            End If
                        End If

                    Else
                        If courseSubTrialTerm2Id <> -1 Then
                            strQry = "SELECT Sum(USACourseSubjectTrialTool.MaxMark) AS Expr1 " &
                                     "FROM USACourseSubjectTrialTool " &
                                     "WHERE USACourseSubjectTrialTool.CourseSubjectTrialId=" & courseSubTrialTerm2Id

                            sqlcmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                            maxmark = CInt(Val(sqlcmd.ExecuteScalar))
                            If (Val(totTrialMaxMark) < maxmark) Then
                                Throw New Exception("Total exceeds the limit")
                            Else
                                If (cboPart.Text = gcnstPart1 And maxmark < Val(totTrialMaxMark)) Then
                                    Throw New Exception("Total max.score of tools of '" & cboSubject.Text & "' is not equal to max.score set to the assessment '" & cboTrial.Text & "' for this subject")
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        Else
            ' In the single-term branch every row goes to courseSubTrialId; rows without a tool id
            ' are skipped, and the loop does not stop at them.
            For j As Integer = 0 To dgvCourseSubjectTool.Rows.Count - 1
                htCourseSubTrialTool = New Hashtable
                If Not IsDBNull(dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value) And dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value IsNot Nothing Then
                    htCourseSubTrialTool.Add("CourseSubjectTrialId", courseSubTrialId)
                    htCourseSubTrialTool.Add("ToolId", dgvCourseSubjectTool.Rows(j).Cells(cxToolId).Value)
                    If Not maxScoreVisible Then
                        htCourseSubTrialTool.Add("MaxMark", 0)
                    Else
                        htCourseSubTrialTool.Add("MaxMark", dgvCourseSubjectTool.Rows(j).Cells(cxMaxScore).Value)
                    End If

                    htCourseSubTrialTool.Add("ToolOrder", dgvCourseSubjectTool.Rows(j).Cells(cxSlOrder).Value)
                    ' An empty cxCourseSubToolId cell means the row has no stored id yet, so it is
                    ' inserted with a fresh id; otherwise it is updated through the id held in
                    ' that cell.
                    If IsDBNull(dgvCourseSubjectTool.Rows(j).Cells(cxCourseSubToolId).Value) Or dgvCourseSubjectTool.Rows(j).Cells(cxCourseSubToolId).Value = Nothing Then
                        courseSubTrialToolId = getNewUnreservedId("CourseSubjectTrialToolId", "USACourseSubjectTrialTool", conSchool, tranObj)
                        htCourseSubTrialTool.Add("CourseSubjectTrialToolId", courseSubTrialToolId)
                        htCourseSubTrialTool.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked, strSQL("Y"), strSQL("N")))
                        saveRecords("USACourseSubjectTrialTool", htCourseSubTrialTool, "", conSchool, tranObj)
                    Else
                        htCourseSubTrialTool.Add("ShowToolInReportCard", IIf(chkbxshowinReportCard.Checked, strSQL("Y"), strSQL("N")))
                        saveRecords("USACourseSubjectTrialTool", htCourseSubTrialTool, "CourseSubjectTrialToolId=" & dgvCourseSubjectTool.Rows(j).Cells(cxCourseSubToolId).Value, conSchool, tranObj)
                    End If
                End If
            Next j
        End If
    End Sub

    ''' <summary>
    ''' Runs the checks in order, and the first one that fails shows its message, moves focus and
    ''' returns False. The database-backed checks come last, so they run only when the in-memory
    ''' checks pass.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If Not blView Then
            uMsgE("No data to delete")
            cboSection.Focus()
            isValidDelete = False

        ElseIf (cboTerm.SelectedValue = -9999L) And (courseSubTrialTerm1Id = -1 And courseSubTrialTerm2Id = -1) Then
            uMsgE("No data to delete")
            cboSection.Focus()
            isValidDelete = False

        ElseIf (cboTerm.SelectedValue <> -9999L) And (courseSubTrialId = -1) Then
            uMsgE("No data to delete")
            cboSection.Focus()
            isValidDelete = False
        ElseIf gridNoDataDelete() = True Then
            uMsgE("No data to delete")
            dgvCourseSubjectTool.ClearSelection()
            ' Selecting Rows(0) requires the grid to hold at least one row.
            dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = True
            dgvCourseSubjectTool.Focus()
            isValidDelete = False

        ElseIf isExistinToolMarkEntry() = True Then
            uMsgE("Can't Delete; Tool Mark Entry already done.")
            btnView.Focus()
            isValidDelete = False
        ElseIf validAllotment() = True Then
            uMsgE("Can't Delete; Subject already Uploaded.")
            btnView.Focus()
            isValidDelete = False
        Else
            isValidDelete = True
        End If
    End Function

    ''' <summary>
    ''' Returns True when the grid has at least one tool row and USAUploadMark holds a row with
    ''' UploadStatus 'Y' for the selected course subject. The query does not depend on the row, so
    ''' every pass gives the same answer; it also runs without a transaction.
    ''' </summary>
    Private Function validAllotment()
        Dim dt As New DataTable
        Dim dt1 As New DataTable
        Dim strQry As String
        Dim rwcount As Integer = 0
        For intRow As Integer = 0 To dgvCourseSubjectTool.Rows.Count - 1
            If Not IsDBNull(dgvCourseSubjectTool.Rows(intRow).Cells(cxToolId).Value) And dgvCourseSubjectTool.Rows(intRow).Cells(cxToolId).Value IsNot Nothing Then
                strQry = "SELECT USAUploadMark.UploadId, USAUploadMark.DivisionId, USAUploadMark.CourseSubjectId, USAUploadMark.SubjectId, USAUploadMark.TermId, USAUploadMark.TrialId, USAUploadMark.UploadStatus, USAUploadMark.ToolId
                            FROM USAUploadMark
                            WHERE ( ((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue & ")  AND ((USAUploadMark.UploadStatus)='Y'))"
                dt1 = getDataTable(strQry, conSchool)
                If dt1.Rows.Count > 0 Then
                    rwcount = 1
                End If
            End If
        Next

        If rwcount = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True only when every row's cxCourseSubToolId cell is Nothing, and stops at the first
    ''' row that has one. With no rows the result keeps its default of False.
    ''' </summary>
    Private Function gridNoDataDelete() As Boolean
        For i As Integer = 0 To dgvCourseSubjectTool.RowCount - 1
            If (dgvCourseSubjectTool.Rows(i).Cells(cxCourseSubToolId).Value = Nothing) Then
                gridNoDataDelete = True
            Else
                gridNoDataDelete = False
                Exit For
            End If
        Next

        If gridNoDataDelete = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Removes the tool rows of the selected trial ids inside tranObj; as in save, an online upload
    ''' makes it show a message and return without deleting.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        Dim strQry As String

        If (strEssOnlineSchoolId <> "") Then
            If (existEssConnect(CLng(cboSubject.SelectedValue), tranObj)) Then
                uMsgE("Can't Delete, mark entry already uploaded")
                Exit Sub
            End If
        End If

        If (cboTerm.SelectedValue = -9999L) Then
            ' Only the first two term ids go into the IN list; with ids 12 and -1 the condition is
            ' "CourseSubjectTrialId in(12,-1)".
            strQry = "CourseSubjectTrialId in(" & courseSubTrialTerm1Id & "," & courseSubTrialTerm2Id & ")"
            deleteRecords("USACourseSubjectTrialTool", strQry, conSchool, tranObj)
        Else
            strQry = "CourseSubjectTrialId=" & courseSubTrialId
            deleteRecords("USACourseSubjectTrialTool", strQry, conSchool, tranObj)
        End If
    End Sub

    ''' <summary>
    ''' Sets isExistinToolMarkEntryStatus, which btnSave_Click reads afterwards to reset the flag
    ''' and refresh the form.
    ''' </summary>
    Private Sub MarkEntryExists()
        If isExistinToolMarkEntry() = True Then
            isExistinToolMarkEntryStatus = True
            DisableControls()
            chkbxshowinReportCard.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Checks USAUploadMarkEntryeSSOnline for the given course subject, the term in cboTerm.Tag and
    ''' the trial in cboTrial.SelectedValue; it runs inside sqlTran when one is passed.
    ''' </summary>
    Private Function existEssConnect(ByVal courseSubjectId As Long, Optional sqlTran As OleDb.OleDbTransaction = Nothing) As Boolean
        Dim dtUpload As New DataTable
        Dim rowArr() As DataRow
        Dim isUploaded As Boolean = False

        dtUpload = getDataTable("Select * From USAUploadMarkEntryeSSOnline WHERE USAUploadMarkEntryeSSOnline.CourseSubjectId= " & courseSubjectId & " AND USAUploadMarkEntryeSSOnline.TermId =" & cboTerm.Tag & " AND USAUploadMarkEntryeSSOnline.TrialId IN( " & cboTrial.SelectedValue & ")", conSchool, sqlTran)
        If (dtUpload.Rows.Count > 0) Then
            ' A QUEUED row, or a COMPLETED row whose DownloadStatus is 'N', counts as uploaded.
            rowArr = dtUpload.Select("UploadStatus='QUEUED'")
            Dim row() As DataRow = dtUpload.Select("UploadStatus='COMPLETED' And DownloadStatus='N'")
            If (rowArr.Length > 0) Then
                isUploaded = True
            ElseIf (row.Length > 0) Then
                isUploaded = True
            End If
        End If

        ' When neither status matches, the function ends without a Return and yields the Boolean
        ' default, False.
        If (isUploaded = True) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Errors from init are reported through errorTrap rather than raised out of the Load event.
    ''' </summary>
    Private Sub frmCourseSubjectTool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                ' dtAllot is cleared before the grid is rebuilt and viewData refills it.
                dtAllot.Clear()
                initItemGrid()
                viewData()
                ' The mark-entry lock is checked only for a single term, never for the -9999
                ' selection.
                If Not cboTerm.SelectedValue = -9999L Then
                    MarkEntryExists()
                End If
                ' Selecting cell 0 of row 0 needs viewData to leave at least one row; otherwise
                ' the exception is reported by the Catch.
                dgvCourseSubjectTool.ClearSelection()
                dgvCourseSubjectTool.Rows(0).Cells(cxTool).Selected = True
                dgvCourseSubjectTool.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim tranObj As OleDbTransaction
        Dim transPending As Boolean = False

        Try
            ' dtSubjectToolId and the trial ids are loaded before validation and outside the
            ' transaction; save reads both.
            dtSubjectToolId = getSubTrialTool()
            getCourseSubTrialId()

            If isValidSave() Then
                Cursor = Cursors.WaitCursor
                tranObj = conSchool.BeginTransaction
                ' transPending is True only between BeginTransaction and Commit, so the Catch
                ' rolls back only an open transaction and never one that has already been
                ' committed.
                transPending = True
                save(tranObj)
                tranObj.Commit()
                transPending = False
                saverefresh()
                Cursor = Cursors.Default
            End If
            ' The lock reset runs whether or not isValidSave passed, and again in the Catch, so a
            ' mark-entry lock set by the view is always cleared after a save attempt.
            If isExistinToolMarkEntryStatus = True Then
                isExistinToolMarkEntryStatus = False
                DisableControls()
                refreshForm()
            End If
        Catch ex As Exception
            If transPending Then tranObj.Rollback()
            If isExistinToolMarkEntryStatus = True Then
                isExistinToolMarkEntryStatus = False
                DisableControls()
                refreshForm()
            End If
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' After a successful save, clears the grid, the trial selection, both max-mark boxes and the
    ''' report-card checkbox, then sends focus back to the trial box.
    ''' </summary>
    Private Sub saverefresh()
        initGrid()
        cboTrial.SelectedValue = -99999
        txtMaxMark.Text = ""
        txtToolMaxMark.Text = ""
        chkbxshowinReportCard.Checked = False
        cboTrial.Focus()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Validates, asks for confirmation, and only then opens the transaction, so a refusal at
    ''' either step leaves the database untouched.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDbTransaction
        Dim transPending As Boolean = False

        Try
            If isValidDelete() Then
                If uMsgBoxDelete(cnstFormCaption, " Course Subject Tool") Then
                    Cursor = Cursors.WaitCursor
                    tranObj = conSchool.BeginTransaction
                    transPending = True
                    delete(tranObj)
                    tranObj.Commit()
                    transPending = False
                    refreshForm()
                    cboSection.Focus()
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            ' Rolls back only when the transaction was begun and not yet committed.
            If transPending Then tranObj.Rollback()
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Course Subject Tool")
        End Try
    End Sub


End Class
