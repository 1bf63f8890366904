' Saves the grid's sub-subject rows into USACourseSubSubjectTrial for the trial or trials chosen
' in cboTrial, and runs the checkbox list used to pick a custom set of trials. getTrialId turns
' the trial choice into a comma-separated id list in cboTrial.Tag, and save uses that list as a
' DataTable IN filter. The value -9999 means every trial and -9998 means the custom set held in
' customCourseId. customOKk collects the checked ids and sets index, customAdd joins that many
' values into customCourseId and a filter row in dsCustom, and listCheck later re-ticks the saved
' ids. Every query in save runs on the caller's transaction, and the outcome is reported through
' saveRefreshFlag.
Imports System.Data.OleDb
Partial Public Class frmCourseSubSubject
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites the sub-subject rows for the chosen trials using only tranObj, and never commits,
    ''' so the work is kept or undone by whoever owns the transaction. When an online-school id is
    ''' set and existEssConnect reports the subject's marks as already uploaded, it shows a message
    ''' and returns before touching any rows.
    ''' </summary>
    Private Sub save(tranObj As OleDbTransaction)
        Dim cmdObj As New OleDbCommand

        If strEssOnlineSchoolId <> "" Then
            If existEssConnect(cboSubject.SelectedValue, tranObj) Then
                uMsgE("Can't Save, mark entry already uploaded")
                Return
            End If
        End If
        Dim dr, drBeforequery As DataRow()
        Dim hash As Collections.Hashtable
        Dim dt, dt2 As DataTable
        ' -9998 is the custom set of trials, so cboTrial.Tag holds customCourseId, as getTrialId
        ' sets it.
        If cboTrial.SelectedValue = -9998 Then
            Dim TrialMaxmark As Double
            ' Val reads the leading number of the text, so "50" gives 50 and empty or non-numeric
            ' text gives 0.
            TrialMaxmark = Val(txtSubSubjectMaxMark.Text)
            ' Distinct trials that exist for the chosen assessment, course subject and term.
            dt = getDataTable("SELECT DISTINCT USACourseSubjectTrial.TrialId
                   FROM USACourseSubjectTrial INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId = USACourseSubjectAssessment.CourseSubjectAssessmentId
                   WHERE (USACourseSubjectAssessment.CourseSubjectAssessmentId = " & cboAssessment.SelectedValue & ") AND (USACourseSubjectAssessment.CourseSubjectId = " & cboSubject.SelectedValue & ") AND (USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & ")", conSchool, tranObj)

            ' Keeps only the trials that are also in the Tag list. If dt has trials 3, 5 and 8 and
            ' Tag is "3, 5", the rows for 3 and 5 remain.
            drBeforequery = dt.Select("TrialId IN (" & cboTrial.Tag & ")")
            ' Every selected trial must have a max mark equal to the entered total. With trial 3
            ' at 50, trial 5 at 40 and an entry of 50, trial 3 passes, trial 5 sets
            ' maxMarkLessOrGreater to False, and the loop stops with the check False. With no
            ' rows, the loop does not run and maxMarkEqualCheck keeps its earlier value.
            For i = 0 To drBeforequery.Count - 1
                If getMaxmarkTrial(drBeforequery(i).Item("TrialId"), tranObj) = TrialMaxmark Then
                    maxMarkEqualCheck = True
                Else
                    If TrialMaxmark < getMaxmarkTrial(drBeforequery(i).Item("TrialId"), tranObj) Then
                        maxMarkLessOrGreater = True
                    ElseIf TrialMaxmark > getMaxmarkTrial(drBeforequery(i).Item("TrialId"), tranObj) Then
                        maxMarkLessOrGreater = False
                    End If
                    maxMarkEqualCheck = False
                    Exit For
                End If
            Next
            If maxMarkEqualCheck = True Then
                ' This snapshot is taken before the deletes below, so the existing SubSubjectOrder
                ' values can still be copied onto the new rows.
                strQry = "SELECT USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubjectId, USACourseSubSubjectTrial.SubSubjectOrder
                                            FROM USACourseSubSubjectTrial"
                dt2 = getDataTable(strQry, conSchool, tranObj)

                ' First pass: deletes the existing sub-subject rows of each selected trial.
                ' getCourseSubTrialId2 sets courseSubTrialId2, which the query string reads.
                For i = 0 To drBeforequery.Count - 1
                    getCourseSubTrialId2(drBeforequery(i).Item("TrialId"), tranObj)
                    strQry = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubjectId, USACourseSubSubjectTrial.MaxScore, USACourseSubSubjectTrial.SubSubjectOrder FROM USACourseSubSubjectTrial WHERE (((USACourseSubSubjectTrial.CourseSubjectTrialId)=" & courseSubTrialId2 & "))"
                    dtcheckexistingentry = getDataTable(strQry, conSchool, tranObj)
                    If dtcheckexistingentry.Rows.Count > 0 Then
                        For j = 0 To dtcheckexistingentry.Rows.Count - 1
                            deleteRecords("USACourseSubSubjectTrial", "CourseSubSubjectTrialId=" & dtcheckexistingentry.Rows(j).Item("CourseSubSubjectTrialId"), conSchool, tranObj)
                        Next
                    End If
                Next
                ' Second pass: inserts the grid rows. Trials whose max mark is 0 are skipped. The
                ' equality test repeats the check made above.
                For i = 0 To drBeforequery.Count - 1

                    If getMaxmarkTrial(drBeforequery(i).Item("TrialId"), tranObj) = 0 Then
                    ElseIf getMaxmarkTrial(drBeforequery(i).Item("TrialId"), tranObj) = TrialMaxmark Then
                        getCourseSubTrialId2(drBeforequery(i).Item("TrialId"), tranObj)
                        For k = 0 To dgvCourseSubSubject.Rows.Count - 1
                            hash = New Collections.Hashtable
                            If dgvCourseSubSubject.Rows(k).Cells(cxSubject).Value <> Nothing Then
                                hash.Add("CourseSubjectTrialId", courseSubTrialId2)
                                hash.Add("SubjectId", dgvCourseSubSubject.Rows(k).Cells(cxSubjectId).Value)
                                If maxScoreVisible = False Then
                                    hash.Add("MaxScore", 0)
                                Else
                                    hash.Add("MaxScore", dgvCourseSubSubject.Rows(k).Cells(cxMaxScore).Value)
                                End If

                                If Not cboSubject.SelectedValue = Nothing Then
                                    hash.Add("CourseSubjectId", strSQL(cboSubject.SelectedValue))
                                End If
                                ' The order comes from the first snapshot row with the same course
                                ' subject and sub-subject. When there is no such row, it falls
                                ' back to 0.
                                dr = dt2.Select("CourseSubjectId = " & cboSubject.SelectedValue & " And SubjectId = " & dgvCourseSubSubject.Rows(k).Cells(cxSubjectId).Value)
                                If dr.Count > 0 Then
                                    hash.Add("SubSubjectOrder", dr(0)("SubSubjectOrder"))
                                Else
                                    hash.Add("SubSubjectOrder", 0)
                                End If

                                ' Only grid rows whose id cell is empty get a new id from
                                ' getNewUnreservedId and are inserted. Rows that already carry an
                                ' id are not written in this pass.
                                If IsDBNull(dgvCourseSubSubject.Rows(k).Cells(cxCourseSubSubjectTrialId).Value) Or dgvCourseSubSubject.Rows(k).Cells(cxCourseSubSubjectTrialId).Value = Nothing Then
                                    CourseSubSubjectTrialId = getNewUnreservedId("CourseSubSubjectTrialId", "USACourseSubSubjectTrial", conSchool, tranObj)
                                    hash.Add("CourseSubSubjectTrialId", CourseSubSubjectTrialId)
                                    strQry = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubjectId, USACourseSubSubjectTrial.MaxScore, USACourseSubSubjectTrial.SubSubjectOrder FROM USACourseSubSubjectTrial WHERE (((USACourseSubSubjectTrial.CourseSubjectTrialId)=" & courseSubTrialId2 & "))"
                                    dtcheckexistingentry = getDataTable(strQry, conSchool, tranObj)
                                    saveRecords("USACourseSubSubjectTrial", hash, "", conSchool, tranObj)
                                End If
                            End If
                        Next

                    End If
                Next
                ' False after a save. The mismatch path below sets it True instead.
                saveRefreshFlag = False
            Else
                ' True means the entered total is below a trial's max mark. False means it is
                ' above.
                If maxMarkLessOrGreater Then
                    uMsgE("Total max.score of sub subject of '" & cboSubject.Text & "' is not equal to max.score set to the assessment for this subject")
                Else
                    uMsgE("Total exceeds the limit")
                End If
                saveRefreshFlag = True
            End If
        ElseIf cboTrial.SelectedValue = -9999 Then
            Dim TrialMaxmark As Double
            TrialMaxmark = Val(txtSubSubjectMaxMark.Text)
            dt = getDataTable("SELECT DISTINCT USACourseSubjectTrial.TrialId
                    FROM            USACourseSubjectTrial INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId = USACourseSubjectAssessment.CourseSubjectAssessmentId
                    WHERE        (USACourseSubjectAssessment.CourseSubjectAssessmentId = " & cboAssessment.SelectedValue & ") AND (USACourseSubjectAssessment.CourseSubjectId = " & cboSubject.SelectedValue & ") AND (USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue & ")", conSchool, tranObj)
            ' Here drBeforequery only feeds the max-mark check. The save loop below walks every
            ' row of dt, not just the filtered ones.
            drBeforequery = dt.Select("TrialId IN (" & cboTrial.Tag & ")")
            For i = 0 To drBeforequery.Count - 1
                If getMaxmarkTrial(drBeforequery(i).Item("TrialId"), tranObj) = TrialMaxmark Then
                    maxMarkEqualCheck = True
                Else
                    If TrialMaxmark < getMaxmarkTrial(drBeforequery(i).Item("TrialId"), tranObj) Then
                        maxMarkLessOrGreater = True
                    ElseIf TrialMaxmark > getMaxmarkTrial(drBeforequery(i).Item("TrialId"), tranObj) Then
                        maxMarkLessOrGreater = False
                    End If
                    maxMarkEqualCheck = False
                    Exit For
                End If
            Next
            If maxMarkEqualCheck = True Then
                strQry = "SELECT USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubjectId, USACourseSubSubjectTrial.SubSubjectOrder
                                            FROM USACourseSubSubjectTrial"
                dt2 = getDataTable(strQry, conSchool, tranObj)
                ' Each trial is cleared and refilled in the same iteration, rather than in two
                ' passes as in the custom branch.
                For i = 0 To dt.Rows.Count - 1
                    If getMaxmarkTrial(dt.Rows(i).Item("TrialId"), tranObj) = 0 Then
                    ElseIf getMaxmarkTrial(dt.Rows(i).Item("TrialId"), tranObj) = TrialMaxmark Then

                        getCourseSubTrialId2(dt(i).Item("TrialId"), tranObj)
                        strQry = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubjectId, USACourseSubSubjectTrial.MaxScore, USACourseSubSubjectTrial.SubSubjectOrder FROM USACourseSubSubjectTrial WHERE (((USACourseSubSubjectTrial.CourseSubjectTrialId)=" & courseSubTrialId2 & "))"
                        dtcheckexistingentry = getDataTable(strQry, conSchool, tranObj)
                        If dtcheckexistingentry.Rows.Count > 0 Then
                            For j = 0 To dtcheckexistingentry.Rows.Count - 1
                                deleteRecords("USACourseSubSubjectTrial", "CourseSubSubjectTrialId=" & dtcheckexistingentry.Rows(j).Item("CourseSubSubjectTrialId"), conSchool, tranObj)
                            Next
                        End If

                        getCourseSubTrialId2(dt.Rows(i).Item("TrialId"), tranObj)
                        For k = 0 To dgvCourseSubSubject.Rows.Count - 1
                            hash = New Collections.Hashtable
                            If dgvCourseSubSubject.Rows(k).Cells(cxSubject).Value <> Nothing Then
                                hash.Add("CourseSubjectTrialId", courseSubTrialId2)
                                hash.Add("SubjectId", dgvCourseSubSubject.Rows(k).Cells(cxSubjectId).Value)
                                If maxScoreVisible = False Then
                                    hash.Add("MaxScore", 0)
                                Else
                                    hash.Add("MaxScore", dgvCourseSubSubject.Rows(k).Cells(cxMaxScore).Value)
                                End If

                                If Not cboSubject.SelectedValue = Nothing Then
                                    hash.Add("CourseSubjectId", strSQL(cboSubject.SelectedValue))
                                End If

                                dr = dt2.Select("CourseSubjectId = " & cboSubject.SelectedValue & " And SubjectId = " & dgvCourseSubSubject.Rows(k).Cells(cxSubjectId).Value)
                                If dr.Count > 0 Then
                                    hash.Add("SubSubjectOrder", dr(0)("SubSubjectOrder"))
                                Else
                                    hash.Add("SubSubjectOrder", 0)
                                End If

                                ' The same rule as the custom branch: only rows with an empty id
                                ' cell are inserted, each with a fresh id.
                                If IsDBNull(dgvCourseSubSubject.Rows(k).Cells(cxCourseSubSubjectTrialId).Value) Or dgvCourseSubSubject.Rows(k).Cells(cxCourseSubSubjectTrialId).Value = Nothing Then
                                    CourseSubSubjectTrialId = getNewUnreservedId("CourseSubSubjectTrialId", "USACourseSubSubjectTrial", conSchool, tranObj)
                                    hash.Add("CourseSubSubjectTrialId", CourseSubSubjectTrialId)
                                    saveRecords("USACourseSubSubjectTrial", hash, "", conSchool, tranObj)
                                End If
                            End If
                        Next

                    End If
                Next
                saveRefreshFlag = False
            Else
                If maxMarkLessOrGreater Then
                    uMsgE("Total max.score of sub subject of '" & cboSubject.Text & "' is not equal to max.score set to the assessment for this subject")
                Else
                    uMsgE("Total exceeds the limit")
                End If
                saveRefreshFlag = True
            End If
        Else
            ' Single trial: every sub-subject row of courseSubTrialId is removed before the grid
            ' is reinserted. This branch is keyed by that field, not by cboTrial.Tag, and does not
            ' run the max-mark check.
            strQry = "DELETE USACourseSubSubjectTrial.CourseSubjectTrialId
                FROM USACourseSubSubjectTrial
                WHERE (((USACourseSubSubjectTrial.CourseSubjectTrialId)=" & courseSubTrialId & "))"
            cmdObj = New OleDbCommand(strQry, conSchool, tranObj)
            cmdObj.ExecuteNonQuery()
            ' Loaded after the delete, so this trial's own rows are already gone. Any order found
            ' comes from other rows that share the course subject and sub-subject.
            strQry = "SELECT USACourseSubSubjectTrial.CourseSubjectId, USACourseSubSubjectTrial.SubjectId, USACourseSubSubjectTrial.SubSubjectOrder
                                FROM USACourseSubSubjectTrial"
            dt2 = getDataTable(strQry, conSchool, tranObj)
            For i = 0 To dgvCourseSubSubject.Rows.Count - 1
                hash = New Collections.Hashtable
                ' Rows are filtered on the SubjectId cell here. Every kept row gets a new id
                ' whatever its id cell holds, because all of the trial's old rows were just
                ' deleted.
                If IsDBNull(dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value) = False And dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value IsNot Nothing Then
                    hash.Add("CourseSubjectTrialId", courseSubTrialId)
                    hash.Add("SubjectId", dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value)
                    If maxScoreVisible = False Then
                        hash.Add("MaxScore", 0)
                    Else
                        hash.Add("MaxScore", dgvCourseSubSubject.Rows(i).Cells(cxMaxScore).Value)
                    End If

                    If Not cboSubject.SelectedValue = Nothing Then
                        hash.Add("CourseSubjectId", strSQL(cboSubject.SelectedValue))
                    End If
                    dr = dt2.Select("CourseSubjectId = " & cboSubject.SelectedValue & " And SubjectId = " & dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value)
                    If dr.Count > 0 Then
                        hash.Add("SubSubjectOrder", dr(0)("SubSubjectOrder"))
                    Else
                        hash.Add("SubSubjectOrder", 0)
                    End If


                    CourseSubSubjectTrialId = getNewUnreservedId("CourseSubSubjectTrialId", "USACourseSubSubjectTrial", conSchool, tranObj)
                    hash.Add("CourseSubSubjectTrialId", CourseSubSubjectTrialId)

                    saveRecords("USACourseSubSubjectTrial", hash, "", conSchool, tranObj)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Readies the form for the next entry. It rebuilds the grid, switches the trial choice back to
    ''' all trials (-9999), clears both max-mark boxes and puts focus on the trial combo.
    ''' </summary>
    Private Sub saverefresh()
        initGrid()
        cboTrial.SelectedValue = -9999
        txtMaxMark.Text = ""
        txtSubSubjectMaxMark.Text = ""
        cboTrial.Focus()
    End Sub
#Region "Custom subject filtering"
    Private Sub customOKk()
        ' Array.Clear zeroes the entries but keeps the length, so strarray is grown to the list's
        ' size when shorter. index ends as the count of checked items, which
        ' customAdd reads.
        Array.Clear(strarray, 0, strarray.Length)
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items(i).Checked = True Then
                ' SubItems(1) holds the first column of the trial combo's row, shown in the
                ' zero-width Id column that listLoad creates.
                strarray(index) = lstCustom.Items(i).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds table 0 of dsCustom with one row per filtered field: Name, Condition (the IN filter
    ''' text) and Id (the comma-separated ids). contentDelete, customAdd and listCheck all read
    ''' Tables(0).
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub
    ''' <summary>
    ''' Drops every saved filter row for Name. The guard skips the work when there is no table or
    ''' the table has no rows.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables.Count > 0 AndAlso dsCustom.Tables(0).Rows.Count > 0 Then
            For i = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                    dsCustom.Tables(0).Rows(i).Delete()
                End If
            Next
            ' Commits the deletions so the marked rows leave the table.
            dsCustom.AcceptChanges()
        End If
    End Sub
    ''' <summary>
    ''' Joins the first index values into customCourseId and appends a filter row. With value {4, 7,
    ''' 9}, index 2 and Name "TrialId", customCourseId is "4,7" and Condition is "TrialId IN(4,7) ".
    ''' When index is 0 the loop does not run and customCourseId keeps its previous text.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value As Integer())
        dsCustom.AcceptChanges()
        For i = 0 To index - 1
            If i = 0 Then
                customCourseId = value(i)
            Else
                customCourseId = customCourseId & "," & value(i)
            End If
        Next
        Dim strFilter As String
        strFilter = Name & " IN(" & customCourseId & ") "
        Dim j As Integer
        ' The row count before the add is the index of the row about to be appended.
        j = dsCustom.Tables(0).Rows.Count()
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(j).Item("Name") = Name
        dsCustom.Tables(0).Rows(j).Item("Condition") = strFilter
        dsCustom.Tables(0).Rows(j).Item("Id") = customCourseId

    End Sub
    ''' <summary>
    ''' Refills lstCustom from the trial combo and ticks the ids saved for Name in dsCustom. When
    ''' several rows match, the last one's ids win.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        If cbo.Name = cboTrial.Name Then

            ' Skips the first two combo entries. A new item's own text is SubItems(0), so combo
            ' columns 0 and 1 land in SubItems(1) and SubItems(2).
            For i = 2 To cbo.Items.Count - 1
                Dim lvitem As New ListViewItem
                lvitem.SubItems.Add(cbo.Items(i)(0))
                lvitem.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(lvitem)
            Next
        End If
        For i = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                ' Split on "," matches the separator customAdd uses, so "4,7" gives "4" and "7".
                arrayId = Split(dsCustom.Tables(0).Rows(i).Item("Id"), ",")
            End If
        Next

        If Not IsNothing(arrayId) Then
            For i = 0 To arrayId.Length - 1
                For j = 0 To lstCustom.Items.Count - 1
                    ' Matching is done on text, so ids must be stored in the same form as the
                    ' combo shows them.
                    If arrayId(i) = lstCustom.Items(j).SubItems(1).Text Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Opens the custom-selection panel. The trial-specific steps test the ctrl field, not the cbo
    ''' parameter.
    ''' </summary>
    Private Sub showSelectCustom(ByVal cbo As ComboBox)
        pnlCustom.Visible = True
        If ctrl.Name = "cboTrial" Then
            ' Disables the selectors and the view button while the panel is open, so the selection
            ' cannot change under it.
            uEnableControls(False, cboCourse, cboSubject, cboTerm, cboAssessment, cboTrial, btnView)
        End If

        pnlCustom.Focus()
        If ctrl.Name = "cboTrial" Then
            pnlCustom.Location = New System.Drawing.Point(465, 90)
        End If
        pnlCustom.BringToFront()
    End Sub
    ''' <summary>
    ''' Sets up lstCustom as a headerless three-column checkbox list. The Id column has width 0, so
    ''' it stays hidden but still holds the text that customOKk and listCheck match on.
    ''' </summary>
    Private Sub listLoad()

        lstCustom.Columns.Clear()

        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select" _
                  , 18)
        lstCustom.Columns.Add("Id" _
                 , 0)
        lstCustom.Columns.Add("Name" _
                 , 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True

        lstCustom.View = View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub
#End Region

#Region "Get Trial Id"

    ''' <summary>
    ''' Fills cboTrial.Tag with the trial ids that save uses in its IN filter.
    ''' </summary>
    Private Sub getTrialId()
        cboTrial.Tag = ""
        If cboTrial.SelectedValue = -9999 Then
            ' Joins the Id of every combo entry from index 1 onward with ", ". If those Ids are 3,
            ' 5 and 8, Tag becomes "3, 5, 8".
            For i = 1 To cboTrial.Items.Count - 1
                If i = 1 Then
                    Dim dataRowView As DataRowView
                    dataRowView = CType(cboTrial.Items(i), DataRowView)
                    cboTrial.Tag = dataRowView.Item("Id").ToString
                Else
                    Dim dataRowView As DataRowView
                    dataRowView = CType(cboTrial.Items(i), DataRowView)

                    cboTrial.Tag += ", " + dataRowView.Item("Id").ToString

                End If

            Next
        ElseIf cboTrial.SelectedValue = -9998 Then
            ' The custom set, as customAdd last built it.
            cboTrial.Tag = customCourseId
        Else
            ' A single trial: Tag is just the selected value.
            cboTrial.Tag = cboTrial.SelectedValue
        End If
    End Sub

#End Region

End Class
