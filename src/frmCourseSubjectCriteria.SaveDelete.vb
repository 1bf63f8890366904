' Saves and deletes USACourseSubjectToolCriteria rows, which tie each assessment criterion in the
' grid to a course subject trial tool, using OleDb commands that run inside a transaction supplied
' by the caller. save picks one of three paths from the term, trial and tool combo selections. The
' first path writes to the single tool held in courseSubjectToolId. The other two write to every
' trial tool row matched by the id lists held in the term and trial combos' Tag values. Each path
' inserts or updates criteria rows and then checks the summed max marks against maxscoreTrial.
' isValidDelete runs a chain of mark entry and upload checks before delete runs, and form fields
' such as strQry, omd and courseSubjectToolCriteriaId carry state between these calls.
Imports System.Data.OleDb

Partial Public Class frmCourseSubjectCriteria
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the grid's criteria rows for the selected tool or tools, and throws when the
    ''' resulting max mark totals break the limit. The throw leaves any rollback to the caller that
    ''' owns transObj.
    ''' </summary>
    Private Sub save(ByVal transObj As OleDbTransaction)
        Dim dtTemp As New DataTable
        Dim Cmd As New OleDbCommand
        Dim h As Hashtable
        Dim dt As New DataTable

        ' This path is taken only when none of the term, trial and tool combos holds its special
        ' value. VB's And evaluates every comparison here, so every combo must have a
        ' SelectedValue that can be compared.
        If cboTerm.SelectedValue <> -9999 And
           cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 And cboTool.SelectedValue <> -99999 Then

            ' Rows are read top to bottom. The first row with no criteria id ends the loop, so any
            ' rows below a blank row are never saved.
            For i = 0 To dgvCourseSubjectCriteria.Rows.Count - 1
                h = New Hashtable
                If Not IsDBNull(dgvCourseSubjectCriteria.Rows(i).Cells(cxAssessmentCriteriaId).Value) And Not IsNothing(dgvCourseSubjectCriteria.Rows(i).Cells(cxAssessmentCriteriaId).Value) Then
                    ' courseSubjectToolId identifies the one trial tool that every row in this
                    ' path is attached to.
                    h.Add("CourseSubjectTrialToolId", courseSubjectToolId)
                    h.Add("CriteriaId", dgvCourseSubjectCriteria.Rows(i).Cells(cxAssessmentCriteriaId).Value)

                    ' When the max score column is hidden, 0 is stored as MaxMark instead of the
                    ' cell value.
                    If maxScoreVisible = True Then
                        h.Add("MaxMark", dgvCourseSubjectCriteria.Rows(i).Cells(cxMaxScore).Value)
                    Else : h.Add("MaxMark", 0)
                    End If

                    h.Add("CriteriaOrder", dgvCourseSubjectCriteria.Rows(i).Cells(cxCriteriaOrder).Value)

                    ' The field is reloaded for each row. It feeds both the in-use query and the
                    ' update's where clause below.
                    courseSubjectToolCriteriaId = dgvCourseSubjectCriteria.Rows(i).Cells(cxCourseSubjectToolCriteriaId).Value

                    ' A row that already has a criteria row id is updated. A row without one gets
                    ' a new id and is inserted.
                    If Not IsDBNull(dgvCourseSubjectCriteria.Rows(i).Cells(cxCourseSubjectToolCriteriaId).Value) And Not IsNothing(dgvCourseSubjectCriteria.Rows(i).Cells(cxCourseSubjectToolCriteriaId).Value) Then

                        strQry = "Select 1 from USACriteriaMarkEntryDet Where CourseSubjectToolCriteriaId=" & courseSubjectToolCriteriaId
                        omd = New OleDbCommand(strQry, conSchool, transObj)

                        ' Any mark entry row pointing at this criteria row makes the scalar 1. The
                        ' row is then left unchanged, a message is shown, and the loop moves on to
                        ' the next row.
                        If omd.ExecuteScalar = 1 Then
                            uMsgE("Course Subject Criteria already in use")
                        Else
                            saveRecords("USACourseSubjectToolCriteria", h, "CourseSubjectToolCriteriaId=" & courseSubjectToolCriteriaId, conSchool, transObj)
                        End If
                    Else
                        ' The new id is drawn inside the same transaction as the insert that
                        ' follows it.
                        courseSubjectToolCriteriaId = getNewUnreservedId("CourseSubjectToolCriteriaId", "USACourseSubjectToolCriteria", conSchool, transObj)

                        h.Add("CourseSubjectToolCriteriaId", courseSubjectToolCriteriaId)

                        saveRecords("USACourseSubjectToolCriteria", h, "", conSchool, transObj)

                    End If
                Else
                    Exit For
                End If

            Next

            ' The totals are checked only after every row is written, so the SUM sees the new
            ' values. For example, with maxscoreTrial "50", marks 20+20+15=55 throw "Total exceeds
            ' the limit". Marks 20+20=40 throw the not-equal message only when cboPart.Text equals
            ' gcnstPart1.
            If maxScoreVisible = True Then


                strQry = "SELECT Sum(USACourseSubjectToolCriteria.MaxMark) As Exp1 FROM USACourseSubjectToolCriteria WHERE USACourseSubjectToolCriteria.CourseSubjectTrialToolId=" & courseSubjectToolId
                omd = New OleDbCommand(strQry, conSchool, transObj)

                ' SUM returns NULL when the tool has no criteria rows, and in that case no check
                ' is made.
                If Not IsDBNull(omd.ExecuteScalar) Then
                    ' The query is executed a second time here to read the value. Val turns the
                    ' value and maxscoreTrial into numbers before they are compared.
                    Dim intMark As Integer = Val(omd.ExecuteScalar)
                    If Val(maxscoreTrial) < intMark Then
                        Throw New Exception("Total exceeds the limit")
                    ElseIf cboPart.Text = gcnstPart1 And intMark < Val(maxscoreTrial) Then
                        Throw New Exception("Total max.score of criterias of subject '" & cboSubject.Text & "' is not equal to max.score set to the tools for this assessment.")
                    End If
                End If

            End If

        ElseIf cboTerm.SelectedValue = -9999 And cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 And cboTool.SelectedValue <> -99999 Then

            ' This path is used when the term combo holds -9999 but the trial and tool are
            ' specific. The Tag values are pasted into IN (...) lists, so each must be a
            ' comma-separated list of ids. The query yields one row per matching trial tool.
            strQry = "SELECT USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrial.TrialId, USACourseSubjectTrialTool.MaxMark
FROM USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
          WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId in (" & cboTerm.Tag & ") AND USACourseSubjectTrial.TrialId in (" & cboTrial.Tag & ")  AND ToolId=" & cboTool.SelectedValue

            dt = New DataTable
            dt = getDataTable(strQry, conSchool, transObj)

            ' With no matching trial tool rows, nothing is written and no totals are checked.
            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1

                    ' Both fields are overwritten for each trial tool row, so after the loop they
                    ' hold the ids from the last row.
                    courseSubTrialId = dt.Rows(i).Item("CourseSubjectTrialId")
                    courseSubjectToolId = dt.Rows(i).Item("CourseSubjectTrialToolId")

                    ' For each trial tool row, every grid row down to the first blank one is
                    ' written again.
                    For j = 0 To dgvCourseSubjectCriteria.Rows.Count - 1
                        If Not IsDBNull(dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value) And Not IsNothing(dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value) Then

                            strQry = "SELECT CourseSubjectToolCriteriaId FROM USACourseSubjectToolCriteria WHERE CourseSubjectTrialToolId=" & _
                                      courseSubjectToolId & " AND CriteriaId =" & dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value

                            Cmd = New OleDbCommand(strQry, conSchool, transObj)

                            ' When no criteria row exists for this tool and criterion, the scalar
                            ' is Nothing, which the comparison below treats as 0 and so as a new
                            ' row.
                            courseSubjectToolCriteriaId = Cmd.ExecuteScalar
                            courseAssessmentCriteriaId = dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value

                            ' A zero id means the tool has no row for this criterion yet, so one
                            ' is inserted with a fresh id.
                            If courseSubjectToolCriteriaId = 0 Then
                                h = New Hashtable
                                courseSubjectToolCriteriaId = getNewUnreservedId("CourseSubjectToolCriteriaId", "USACourseSubjectToolCriteria", conSchool, transObj)
                                h.Add("CourseSubjectToolCriteriaId", courseSubjectToolCriteriaId)
                                h.Add("CourseSubjectTrialToolId", courseSubjectToolId)
                                h.Add("CriteriaId", dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value)
                                If maxScoreVisible = True Then
                                    h.Add("MaxMark", dgvCourseSubjectCriteria.Rows(j).Cells(cxMaxScore).Value)
                                Else : h.Add("MaxMark", 0)
                                End If
                                h.Add("CriteriaOrder", dgvCourseSubjectCriteria.Rows(j).Cells(cxCriteriaOrder).Value)

                                saveRecords("USACourseSubjectToolCriteria", h, "", conSchool, transObj)
                            Else
                                h = New Hashtable
                                h.Add("CourseSubjectTrialToolId", courseSubjectToolId)
                                h.Add("CriteriaId", dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value)
                                If maxScoreVisible = True Then
                                    h.Add("MaxMark", dgvCourseSubjectCriteria.Rows(j).Cells(cxMaxScore).Value)
                                Else : h.Add("MaxMark", 0)
                                End If
                                h.Add("CriteriaOrder", dgvCourseSubjectCriteria.Rows(j).Cells(cxCriteriaOrder).Value)

                                strQry = "Select 1 from USACriteriaMarkEntryDet Where CourseSubjectToolCriteriaId=" & courseSubjectToolCriteriaId
                                omd = New OleDbCommand(strQry, conSchool, transObj)

                                ' A row that is in use is skipped with a message, and the loop
                                ' goes on with the next grid row.
                                If omd.ExecuteScalar = 1 Then
                                    uMsgE("Course Subject Criteria already in use")
                                Else
                                    saveRecords("USACourseSubjectToolCriteria", h, "CourseSubjectToolCriteriaId =" & courseSubjectToolCriteriaId, conSchool, transObj)
                                End If
                            End If

                        Else
                            ' This Exit For leaves only the grid loop. The outer loop carries on
                            ' with the next trial tool row.
                            Exit For
                        End If

                    Next

                Next

                ' Only two tools are checked here: the one in courseSubToolTerm1Id on the first
                ' pass and the one in courseSubToolTerm2Id on the second. The tools written from
                ' dt are not checked directly.
                If maxScoreVisible = True Then
                    For i = 0 To 1
                        If i = 0 Then
                            strQry = "SELECT Sum(USACourseSubjectToolCriteria.MaxMark) As Exp1 FROM USACourseSubjectToolCriteria WHERE USACourseSubjectToolCriteria.CourseSubjectTrialToolId=" & courseSubToolTerm1Id

                        Else
                            strQry = "SELECT Sum(USACourseSubjectToolCriteria.MaxMark) As Exp1 FROM USACourseSubjectToolCriteria WHERE USACourseSubjectToolCriteria.CourseSubjectTrialToolId=" & courseSubToolTerm2Id

                        End If

                        omd = New OleDbCommand(strQry, conSchool, transObj)

                        ' A tool with no criteria rows returns NULL and is skipped. Otherwise the
                        ' same limit and part checks as the first path apply.
                        If Not IsDBNull(omd.ExecuteScalar) Then

                            Dim intMark As Integer = Val(omd.ExecuteScalar)
                            If Val(maxscoreTrial) < intMark Then
                                Throw New Exception("Total exceeds the limit")
                            ElseIf cboPart.Text = gcnstPart1 And intMark < Val(maxscoreTrial) Then
                                Throw New Exception("Total max.score of criterias of subject '" & cboSubject.Text & "' is not equal to max.score set to the tools for this assessment.")
                            End If
                        End If
                    Next

                End If

            End If

        ElseIf (cboTerm.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Or cboTrial.SelectedValue = -9999) And cboTool.SelectedValue <> -99999 Then

            ' This path is reached when the term combo holds -9999 or the trial combo holds -9998
            ' or -9999, the tool is specific, and the earlier paths did not match. It runs the
            ' same IN-list query as the second path.
            strQry = "SELECT USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrial.TrialId, USACourseSubjectTrialTool.MaxMark
FROM USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
          WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId in (" & cboTerm.Tag & ") AND USACourseSubjectTrial.TrialId in (" & cboTrial.Tag & ")  AND ToolId=" & cboTool.SelectedValue

            dt = New DataTable
            dt = getDataTable(strQry, conSchool, transObj)

            ' As in the second path, the save covers each matched trial tool and every grid row
            ' down to the first blank one.
            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1

                    courseSubTrialId = dt.Rows(i).Item("CourseSubjectTrialId")
                    courseSubjectToolId = dt.Rows(i).Item("CourseSubjectTrialToolId")

                    For j = 0 To dgvCourseSubjectCriteria.Rows.Count - 1
                        If Not IsDBNull(dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value) And Not IsNothing(dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value) Then

                            strQry = "SELECT CourseSubjectToolCriteriaId FROM USACourseSubjectToolCriteria WHERE CourseSubjectTrialToolId=" & _
                                      courseSubjectToolId & " AND CriteriaId =" & dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value

                            Cmd = New OleDbCommand(strQry, conSchool, transObj)

                            ' A missing row gives Nothing, which compares equal to 0 below, so
                            ' that criterion is inserted for this tool.
                            courseSubjectToolCriteriaId = Cmd.ExecuteScalar
                            courseAssessmentCriteriaId = dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value

                            If courseSubjectToolCriteriaId = 0 Then
                                h = New Hashtable
                                courseSubjectToolCriteriaId = getNewUnreservedId("CourseSubjectToolCriteriaId", "USACourseSubjectToolCriteria", conSchool, transObj)
                                h.Add("CourseSubjectToolCriteriaId", courseSubjectToolCriteriaId)
                                h.Add("CourseSubjectTrialToolId", courseSubjectToolId)
                                h.Add("CriteriaId", dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value)
                                If maxScoreVisible = True Then
                                    h.Add("MaxMark", dgvCourseSubjectCriteria.Rows(j).Cells(cxMaxScore).Value)
                                Else : h.Add("MaxMark", 0)
                                End If
                                h.Add("CriteriaOrder", dgvCourseSubjectCriteria.Rows(j).Cells(cxCriteriaOrder).Value)

                                saveRecords("USACourseSubjectToolCriteria", h, "", conSchool, transObj)
                            Else
                                ' The update hashtable leaves out the key column, because the row
                                ' is found through the where clause.
                                h = New Hashtable
                                h.Add("CourseSubjectTrialToolId", courseSubjectToolId)
                                h.Add("CriteriaId", dgvCourseSubjectCriteria.Rows(j).Cells(cxAssessmentCriteriaId).Value)
                                If maxScoreVisible = True Then
                                    h.Add("MaxMark", dgvCourseSubjectCriteria.Rows(j).Cells(cxMaxScore).Value)
                                Else : h.Add("MaxMark", 0)
                                End If
                                h.Add("CriteriaOrder", dgvCourseSubjectCriteria.Rows(j).Cells(cxCriteriaOrder).Value)

                                strQry = "Select 1 from USACriteriaMarkEntryDet Where CourseSubjectToolCriteriaId=" & courseSubjectToolCriteriaId
                                omd = New OleDbCommand(strQry, conSchool, transObj)

                                ' A criteria row that already has mark entries keeps its stored
                                ' values.
                                If omd.ExecuteScalar = 1 Then
                                    uMsgE("Course Subject Criteria already in use")
                                Else
                                    saveRecords("USACourseSubjectToolCriteria", h, "CourseSubjectToolCriteriaId =" & courseSubjectToolCriteriaId, conSchool, transObj)
                                End If
                            End If

                        Else
                            ' This stops the grid loop for the current tool only.
                            Exit For
                        End If

                    Next

                Next

                ' Unlike the second path, this check covers every trial tool row returned in dt.
                ' The first tool whose total breaks the rule throws.
                If maxScoreVisible = True Then
                    For i = 0 To dt.Rows.Count - 1

                        ' The tool id is read from dt again, not from courseSubjectToolId, which
                        ' holds only the last row's id.
                        strQry = "SELECT Sum(USACourseSubjectToolCriteria.MaxMark) As Exp1 FROM USACourseSubjectToolCriteria WHERE USACourseSubjectToolCriteria.CourseSubjectTrialToolId=" & dt.Rows(i).Item("CourseSubjectTrialToolId")

                        omd = New OleDbCommand(strQry, conSchool, transObj)

                        If Not IsDBNull(omd.ExecuteScalar) Then

                            Dim intMark As Integer = Val(omd.ExecuteScalar)
                            If Val(maxscoreTrial) < intMark Then
                                Throw New Exception("Total exceeds the limit")
                            ElseIf cboPart.Text = gcnstPart1 And intMark < Val(maxscoreTrial) Then
                                Throw New Exception("Total max.score of criterias of subject '" & cboSubject.Text & "' is not equal to max.score set to the tools for this assessment.")
                            End If
                        End If
                    Next

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' The checks run in order, and only the first one that fails is reported. That check shows a
    ''' message, moves focus to a related control and returns False; True is returned only when all
    ''' checks pass.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        ' -1 in courseSubjectToolCriteriaId is treated as having no criteria row to delete.
        If courseSubjectToolCriteriaId = -1 Then

            uMsgE("No Data to Delete")
            cboSection.Focus()
            Return False

        ElseIf IsExistingInMarkEntry("USACriteriaMarkEntryDet", "CourseSubjectToolCriteriaId =" & courseSubjectToolCriteriaId) Then
            uMsgE("Can't Delete; Criteria Mark Entry already done.")
            dgvCourseSubjectCriteria.Focus()
            Return False

        ElseIf isExistinCriteriaMarkEntry() Then
            uMsgE("Can't Delete; Criteria Mark Entry already done.")
            btnShow.Focus()
            Return False

        ElseIf isExistinToolMarkEntry() Then
            uMsgE("Can't Delete; Tool Mark Entry already done.")
            btnShow.Focus()
            Return False


        ElseIf validAllotment() = True Then
            uMsgE("Can't Delete; Tool Mark Entry already Uploaded.")
            btnShow.Focus()
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns True when USAUploadMark holds any row with UploadStatus 'Y' for the selected
    ''' subject. No return type is declared, so the result comes back as Object.
    ''' </summary>
    Private Function validAllotment()

        Dim dtMarkUploaded As New DataTable

        Dim dtExistingAllotment As New DataTable

        Dim strQry As String
        Dim msno As Integer = 0
        ' getTermId and getTrialId run before the query. The query itself filters only on the
        ' subject and the upload status.
        getTermId()
        getTrialId()

        strQry = "SELECT USAUploadMark.UploadId, USAUploadMark.DivisionId, USAUploadMark.CourseSubjectId, USAUploadMark.SubjectId, USAUploadMark.TermId, USAUploadMark.TrialId, USAUploadMark.UploadStatus, USAUploadMark.ToolId
                            FROM USAUploadMark
                            WHERE ( ((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue & ")  AND ((USAUploadMark.UploadStatus)='Y'))"

        ' This query runs on conSchool without a transaction.
        dtMarkUploaded = getDataTable(strQry, conSchool)

        ' msno becomes 1 only when at least one uploaded row exists, and that decides the result.
        If dtMarkUploaded.Rows.Count > 0 Then
            msno = 1
        End If

        If msno = 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True when the table has a row matching the where clause together with the current
    ''' courseSubjectToolCriteriaId. With the default "1=1", only the id filter applies.
    ''' </summary>
    Function IsExistingInMarkEntry(ByVal strTableName As String, Optional ByVal strWhereClause As String = "1=1") As Boolean
        Dim Cmd As New OleDbCommand
        ' The field's value is appended to whatever clause the caller passes, so callers must set
        ' courseSubjectToolCriteriaId first.
        strWhereClause = strWhereClause & " AND CourseSubjectToolCriteriaId=" & courseSubjectToolCriteriaId
        Dim strSQL As String = "SELECT 1 FROM " & strTableName & " Where " & strWhereClause
        ' The command has no transaction attached, so it runs directly on conSchool.
        Cmd = New OleDbCommand(strSQL, conSchool)
        ' SELECT 1 returns 1 when a row matches and Nothing when none does, and Nothing makes the
        ' comparison false.
        If Cmd.ExecuteScalar = 1 Then
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' Removes every criteria row attached to courseSubjectTrialToolId, not just the single
    ''' criteria row checked in isValidDelete. The delete runs inside the caller's transaction.
    ''' </summary>
    Private Sub delete(ByVal transObj As OleDbTransaction)
        deleteRecords("USACourseSubjectToolCriteria", " CourseSubjectTrialToolId =" & courseSubjectTrialToolId, conSchool, transObj)
    End Sub

    ''' <summary>
    ''' Gives dsCustom a table with Name, Condition and Id columns. DataSet.Clear removes rows but
    ''' keeps existing tables, and Tables(0) addresses the first table in the set.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub


    ''' <summary>
    ''' Configures lstCustom as a checkbox detail list without headers. A zero-width Id column hides
    ''' the id while keeping it readable as sub-item 1, and Name is sub-item 2.
    ''' </summary>
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        ' The checkbox appears in the narrow Select column, and MultiSelect is turned off so only
        ' one row is highlighted at a time.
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


End Class
