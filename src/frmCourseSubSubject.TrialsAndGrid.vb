' Loads the term and trial combo boxes for a course-subject assessment, checks that the chosen
' terms and trials share one max mark, and lays out the sub-subject grid. A combo value of -99999
' marks an empty choice, and -9999 on the term stands for every listed term. getTermId writes the
' chosen term ids into cboTerm.Tag, and fillTrial filters on that Tag, so getTermId must run
' before fillTrial. checkMaxAssMarkEqual leaves its result in maxMarkEqualCheckForSave and
' isViewable leaves its result in totTrialMaxMark; isValidView reads the first and calls the
' second before a view is allowed. Most methods reuse the shared dt and strQry fields, so their
' contents hold only until the next query runs.
Imports System.Data.OleDb

Partial Public Class frmCourseSubSubject
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------
    Private Sub fillTerm()
        ' Unbinds the old list before the refill binds the new query result.
        cboTerm.DataSource = Nothing
        ' With no assessment chosen, the WHERE 1=2 query returns no rows, so cboTerm gets the same
        ' term columns but an empty list.
        If cboAssessment.SelectedValue = -99999 Then
            mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", _
                            "USATermMaster.TermName", _
                            " USATermMaster INNER JOIN USACourseSubjectTrial" & _
                            " ON USATermMaster.TermId = USACourseSubjectTrial.TermId" & _
                            " WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Lists each term that has a trial row for the chosen assessment; DISTINCT keeps a
            ' term that holds several trials from appearing more than once.
            mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", _
                               "USATermMaster.TermName", _
                               " USATermMaster INNER JOIN USACourseSubjectTrial" & _
                               " ON USATermMaster.TermId = USACourseSubjectTrial.TermId" & _
                               " WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub
    Private Sub fillEmptyTerm()
        cboTerm.DataSource = Nothing
        cboTerm.DataSource = Nothing
        ' Binds cboTerm to an empty TermId/TermName list from the term master, since 1=2 matches
        ' no row.
        mdlCombo.ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
    End Sub
    '----------------- Check Max Mark Equal -----------------
    '----

    Private Sub checkMaxAssMarkEqual()

        Dim dtAss As New DataTable
        ' Only the -9998 and -9999 trial choices are compared here; any other trial value sets the
        ' flag True below.
        If (cboTrial.SelectedValue = -9998 Or cboTrial.SelectedValue = -9999) Then
            Dim maxMark As Integer = Val(txtSubSubjectMaxMark.Text)
            ' The next line builds its query from AssessmentId and filters by the comma list in
            ' cboTrial.Tag, both read after these two calls.
            getAssessmentIdformaxccheck()
            getTrialId()
            ' Loads every trial of the assessment, then DataTable.Select keeps those whose id is
            ' in the Tag list, e.g. a Tag of "4,7" keeps trials 4 and 7.
            Dim dtrow = getDataTable("SELECT USATrialMaster.TrialId, USATrialMaster.TrialName FROM USATrialMaster WHERE (((USATrialMaster.AssessmentId)=" & AssessmentId & "))", conSchool).Select("TrialId IN (" & cboTrial.Tag & ")")
            ' With zero or one matching trial there is nothing to compare, so the flag is set
            ' True.
            If dtrow.Count > 1 Then
                ' Compares max marks pair by pair through getMaxmarkTrialmaxmarkcheck; whatever
                ' the last comparison made sets is what stays in maxMarkEqualCheckForSave, which
                ' isValidView reads.
                For oo = 0 To dtrow.Count - 1
                    For om = 0 To dtrow.Count - 2
                        If getMaxmarkTrialmaxmarkcheck(dtrow(oo)("TrialId")) = getMaxmarkTrialmaxmarkcheck(dtrow(om)("TrialId")) Then
                            maxMarkEqualCheckForSave = True
                        Else
                            maxMarkEqualCheckForSave = False
                            Exit For
                        End If
                    Next
                Next
            Else
                maxMarkEqualCheckForSave = True
            End If
        Else
            maxMarkEqualCheckForSave = True
        End If
    End Sub
    '--------------------------------------------------------
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        ' No assessment chosen: bind an empty trial list with the same columns.
        If cboAssessment.SelectedValue = -99999 Then
            mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", _
                             "USATrialMaster.TrialName", _
                             "USATrialMaster INNER JOIN USACourseSubjectTrial" & _
                             " ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & _
                             " WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboAssessment.SelectedValue <> -99999 Then
            ' Restricts trials to the chosen assessment and to the term ids in cboTerm.Tag, so
            ' getTermId must have filled the Tag before this runs.
            mdlCombo.ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", _
                                                 "USATrialMaster.TrialName", _
                                                 " USATrialMaster INNER JOIN USACourseSubjectTrial" & _
                                                 " ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & _
                                                 " WHERE USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId IN(" & cboTerm.Tag & ")", cboTrial, conSchool, True, True, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    Private Sub fillEmptyTrial()
        cboTrial.DataSource = Nothing
        ' Binds cboTrial to an empty TrialId/TrialName list, since 1=2 matches no row.
        mdlCombo.ucboFillBySort("TrialId", "TrialName", "USATrialMaster where 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "TrialName", Nothing)
    End Sub
    ''' <summary>
    ''' Stores the selected term ids in cboTerm.Tag as a comma list for IN clauses: -1 when the
    ''' combo holds at most one item, every id from index 1 on when -9999 is chosen, else the single
    ''' selected value. Example: items at index 1 and 2 with ids 3 and 5, with -9999 selected, give
    ''' "3,5".
    ''' </summary>
    Private Sub getTermId()
        cboTerm.Tag = -1
        If cboTerm.Items.Count > 1 Then
            If cboTerm.SelectedValue = -9999 Then
                ' Starts at index 1, so the first list entry is left out of the id list.
                For i = 1 To cboTerm.Items.Count - 1
                    If i = 1 Then
                        Dim drv As DataRowView = cboTerm.Items.Item(i)
                        cboTerm.Tag = drv("Id").ToString
                    Else
                        Dim drv As DataRowView = cboTerm.Items.Item(i)
                        ' Tag already holds the first id as a string, so += appends ",5" and
                        ' similar to it.
                        cboTerm.Tag += "," & drv("Id").ToString
                    End If
                Next
            Else
                cboTerm.Tag = cboTerm.SelectedValue
            End If
        Else
            cboTerm.Tag = -1
            Exit Sub
        End If
    End Sub
    '---------------------------------------
    Private Sub getMaxMarkSubTrial()

        ' Max mark is looked up only when assessment, term and trial all have a choice; otherwise
        ' the box is blanked.
        If cboAssessment.SelectedValue <> -99999 And _
            cboTerm.SelectedValue <> -99999 And _
            cboTrial.SelectedValue <> -99999 Then
            strQry = "Select MaxMark from USACourseSubjectTrial" & _
            " Where CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & _
            " And TermId=" & cboTerm.SelectedValue & _
            " And TrialId=" & cboTrial.SelectedValue
            dt = New DataTable
            dt = getDataTable(strQry, conSchool)
            If dt.Rows.Count > 0 Then
                ' Shows MaxMark from the first matching row; no match blanks the box.
                txtMaxMark.Text = dt.Rows(0)("MaxMark")
            Else
                txtMaxMark.Text = ""
            End If
        Else
            txtMaxMark.Text = ""
        End If

    End Sub
    '----------------
    Private Sub initGrid()
        ' The grid starts disabled, with 25 grey placeholder rows and no selection.
        dgvCourseSubSubject.Enabled = False
        dgvCourseSubSubject.Rows.Clear()
        dgvCourseSubSubject.Columns.Clear()
        'CourseSubSubjectTrialId, Sl.No., SubjectId, Sub Subject, Max. Mark, Order, ExistTool
        uDgdfillHeader((dgvCourseSubSubject), "CourseSubSubjectTrialId", "Sl.No.", "SubjectId", "Sub Subject", "Max. Mark", "Order", "ExistTool")
        ' Columns 0, 2 and 6 get a width weight of 0; they carry ids and the existing-row flag.
        ' Order (5) gets 0 too: fillGrid hides it after View, and save never reads it.
        uDgdSetColumnWidthAuto(dgvCourseSubSubject, 0, 0.5, 0, 3, 1, 0, 0)
        udgdColumnAlign(dgvCourseSubSubject, DataGridViewContentAlignment.MiddleLeft, 1, 3, 4, 5)
        udgdColumnNotSortable(dgvCourseSubSubject, 0, 1, 2, 3, 4, 5, 6)
        dgvCourseSubSubject.Rows.Add(25)
        dgvCourseSubSubject.GridColor = Color.Gray
        dgvCourseSubSubject.RowHeadersVisible = False
        dgvCourseSubSubject.RowHeadersWidth = 60
        For Each row As DataGridViewRow In dgvCourseSubSubject.Rows
            row.DefaultCellStyle.BackColor = gInactiveRowColor
        Next
        dgvCourseSubSubject.ClearSelection()
    End Sub
    ''' <summary>
    ''' Loads every subject whose status is not 'O', sorted by name, into dgvsub; dt is replaced, so
    ''' earlier results held in it are lost.
    ''' </summary>
    Private Sub filldgvSub()
        dt = New DataTable
        strQry = "SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName" & vbCrLf & _
                               "                                FROM USASubjectMaster" & vbCrLf & _
                               "                                WHERE (((USASubjectMaster.SubjectStatus)<>'O'))" & vbCrLf & _
                               "                                ORDER BY USASubjectMaster.SubjectName;"
        dt = getDataTable(strQry, conSchool)
        dgvsub.DataSource = dt
    End Sub
    ''----------------------------------------
    Private Function isViewable() As Boolean
        ' Returns True to block the view, not to allow it, and checks only the all-terms choice:
        ' the trial's rows across terms must share one MaxMark. For example, rows of 50, 50 and 50
        ' set totTrialMaxMark to 50 and return False, while any difference sets -1, shows a
        ' message and returns True. Zero rows return False and leave totTrialMaxMark untouched;
        ' four or more rows block with a message. Single terms return False at once.
        If cboTerm.SelectedValue = -9999 Then
            dt = New DataTable
            strQry = "SELECT USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.MaxMark" & vbCrLf & _
                  "                  FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue

            dt = getDataTable(strQry, conSchool)
            If dt.Rows.Count > 0 Then
                If dt.Rows.Count = 2 Then 'Two Terms
                    If dt.Rows(0)("MaxMark") = dt.Rows(1)("MaxMark") Then
                        totTrialMaxMark = dt.Rows(1)("MaxMark")
                        Return False
                    Else
                        totTrialMaxMark = -1
                        uMsgE("Max. Mark of 'Terms' are different")
                        Return True
                    End If
                ElseIf dt.Rows.Count = 3 Then 'Three Terms
                    Dim max As Integer = dt.Rows(0)("MaxMark")
                    If dt.Rows(1)("MaxMark") = max And dt.Rows(2)("MaxMark") = max Then
                        totTrialMaxMark = dt.Rows(1)("MaxMark")
                        Return False
                    Else
                        totTrialMaxMark = -1
                        uMsgE("Max. Mark of 'Terms' are different")
                        Return True
                    End If
                ElseIf dt.Rows.Count = 1 Then 'Final Mark
                    ' No Return here: the function falls through and returns its default False.
                    totTrialMaxMark = dt.Rows(0)("MaxMark")
                Else
                    totTrialMaxMark = -1
                    uMsgE("Selected Assessment is not set for all Terms")
                    Return True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Checks the combos in screen order and stops at the first empty one (-99999), focusing it,
    ''' then checks the flag from checkMaxAssMarkEqual, then isViewable, which shows its own
    ''' message. Returns True only when every check passes.
    ''' </summary>
    Private Function isValidView()
        If cboSection.SelectedValue = -99999 Then
            uMsgE("Select Section")
            cboSection.Focus()
            Return False
        ElseIf cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE("Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE("Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE("Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf maxMarkEqualCheckForSave = False Then
            uMsgE("Max. Mark of Assessments are different")
            Return False
        ElseIf isViewable() = True Then
            Return False
        Else

            Return True
        End If


    End Function
    Private Sub firstRowStyle()
        ' Row 0 is opened for entry only when the grid holds no saved sub-subjects, giving a blank
        ' grid one editable row numbered 1.
        If existSubSubject = False Then
            dgvCourseSubSubject.Rows(0).DefaultCellStyle.BackColor = Color.White
            dgvCourseSubSubject.Rows(0).Cells(cxSubject).ReadOnly = False
            dgvCourseSubSubject.Rows(0).Cells(cxMaxScore).ReadOnly = False
            dgvCourseSubSubject.Rows(0).Cells(cxSlOrder).ReadOnly = False
            dgvCourseSubSubject.Rows(0).Cells(cxSlNo).Value = 1
            dgvCourseSubSubject.Rows(0).Cells(cxSlNo).Selected = False
            dgvCourseSubSubject.Rows(0).Cells(cxSubject).Selected = False
        End If
    End Sub
    ''' <summary>
    ''' Colours and locks rows by their contents. A row with a Sl.No. whose ExistTool cell reads
    ''' "True" is a saved row, so only its order stays editable. Any other filled row is fully
    ''' editable, and rows without a Sl.No. are wiped and made read-only. Sl.No. is rewritten from a
    ''' counter that rises on every row, so it always matches row position plus one.
    ''' </summary>
    Private Sub updateGridStatus(ByVal grid As DataGridView)
        existSubSubject = False
        Dim i As Long = 1
        ' The grid colour and row 0 come from dgvCourseSubSubject rather than the grid argument,
        ' so callers are expected to pass that grid.
        dgvCourseSubSubject.GridColor = Color.Gray
        For Each row As DataGridViewRow In grid.Rows
            If row.Cells(cxSlNo).Value IsNot Nothing Then
                If row.Cells(cxExists).Value = "True" Then 'disable
                    existSubSubject = True
                    row.DefaultCellStyle.BackColor = gInactiveRowColor
                    row.Cells(cxSlOrder).ReadOnly = False
                    row.Cells(cxMaxScore).ReadOnly = True
                    row.Cells(cxSubject).ReadOnly = True
                Else
                    row.DefaultCellStyle.BackColor = Color.White
                    row.Cells(cxSlOrder).ReadOnly = False
                    row.Cells(cxMaxScore).ReadOnly = False
                    row.Cells(cxSubject).ReadOnly = False
                End If
                row.Cells(cxSlNo).Value = i
            Else
                ' Empty rows lose every value except ExistTool.
                row.Cells(cxCourseSubSubjectTrialId).Value = Nothing
                row.Cells(cxSlNo).Value = Nothing
                row.Cells(cxSubjectId).Value = Nothing
                row.Cells(cxSubject).Value = Nothing
                row.Cells(cxMaxScore).Value = Nothing
                row.Cells(cxSlOrder).Value = Nothing
                row.DefaultCellStyle.BackColor = gInactiveRowColor
                row.ReadOnly = True
            End If
            i = i + 1
        Next
        ' When no saved row exists, the cells of row 0 are unlocked so a first entry can be typed.
        If existSubSubject = False Then
            dgvCourseSubSubject.Rows(0).Cells(cxSubject).ReadOnly = False
            dgvCourseSubSubject.Rows(0).Cells(cxMaxScore).ReadOnly = False
            dgvCourseSubSubject.Rows(0).Cells(cxSlOrder).ReadOnly = False
        End If
        firstRowStyle()
    End Sub
    ''' <summary>
    ''' Sets up the entry grid with starred headers and 15 rows, and gives the Order column width
    ''' this time; row 0 is numbered 1 and whitened before updateGridStatus applies the row rules.
    ''' </summary>
    Private Sub initItemGrid()
        dgvCourseSubSubject.Columns.Clear()
        uDgdfillHeader((dgvCourseSubSubject), "CourseSubSubjectTrialId", "Sl.No.", "SubjectId", _
                      "Sub Subject *", "Max. Mark *", "Subject Order *", "ExistTool")
        uDgdSetColumnWidthAuto(dgvCourseSubSubject, 0, 0.5, 0, 3, 1, 1, 0)
        udgdColumnAlign(dgvCourseSubSubject, DataGridViewContentAlignment.MiddleLeft, 3, 4, 5)
        udgdColumnAlign(dgvCourseSubSubject, DataGridViewContentAlignment.MiddleCenter, 1, 5)
        udgdColumnAlign(dgvCourseSubSubject, DataGridViewContentAlignment.MiddleRight, 4)
        udgdColumnNotSortable(dgvCourseSubSubject, 0, 1, 2, 3, 4, 5, 6)

        With dgvCourseSubSubject
            .RowHeadersVisible = False
            .Rows.Add(15)
            .DefaultCellStyle.BackColor = gInactiveRowColor
            .Rows(0).Cells(cxSlNo).Value = 1
            .CurrentRow.DefaultCellStyle.BackColor = Color.White
            .CurrentRow.ReadOnly = False
            ' Sl.No. values are written only by code, so the whole column is read-only.
            .Columns(cxSlNo).ReadOnly = True
            .GridColor = Color.Gray
        End With
        updateGridStatus(dgvCourseSubSubject)
    End Sub
    '------------------------------------
    ''' <summary>
    ''' Needs a single term, so nothing runs when all terms (-9999) are chosen, and courseSubTrialId
    ''' keeps its earlier value.
    ''' </summary>
    Private Sub getCourseSubTrialId()

        ' Sets courseSubTrialId to the first trial-row id matching assessment, term and trial, or
        ' to -1 when none matches.
        If cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 _
        And cboTerm.SelectedValue <> -9999 Then
            strQry = "SELECT CourseSubjectTrialId,TermId FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId =" & cboTrial.SelectedValue & ""
            dt = New DataTable
            dt = getDataTable(strQry, conSchool)
            If dt.Rows.Count > 0 Then
                courseSubTrialId = dt.Rows(0)("CourseSubjectTrialId")
            Else
                courseSubTrialId = -1
            End If
        End If


    End Sub
    ''..........................
    Private Sub getCourseSubTrialId2()

        ' For trial -9998 the ids come from the trial list in cboTrial.Tag; for -9999 they come
        ' from every trial row of the assessment and term. Either way courseSubTrialId becomes a
        ' comma list such as "12, 15", or -1 when there are no rows. Other trial values, and the
        ' all-terms choice, leave it unchanged.
        If cboTrial.SelectedValue = -9998 Then
            If cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 _
            And cboTerm.SelectedValue <> -9999 Then
                strQry = "SELECT CourseSubjectTrialId,TermId FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId In(" & cboTrial.Tag & ")"
                dt = New DataTable
                dt = getDataTable(strQry, conSchool)

                If dt.Rows.Count = 0 Then
                    courseSubTrialId = -1
                    Return
                End If
                courseSubTrialId = dt.Rows(0)("CourseSubjectTrialId")
                For iCnt = 1 To dt.Rows.Count - 1
                    ' Joins with a comma and space, giving a list shaped for an IN clause.
                    courseSubTrialId = courseSubTrialId & ", " & dt.Rows(iCnt)("CourseSubjectTrialId")
                Next
                Return
            End If
        ElseIf cboTrial.SelectedValue = -9999 Then

            If cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 _
            And cboTerm.SelectedValue <> -9999 Then
                strQry = "SELECT CourseSubjectTrialId,TermId FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue
                dt = New DataTable
                dt = getDataTable(strQry, conSchool)

                If dt.Rows.Count = 0 Then
                    courseSubTrialId = -1
                    Return
                End If
                courseSubTrialId = dt.Rows(0)("CourseSubjectTrialId")
                For iCnt = 1 To dt.Rows.Count - 1
                    courseSubTrialId = courseSubTrialId & ", " & dt.Rows(iCnt)("CourseSubjectTrialId")
                Next
            End If
        End If


    End Sub
    ''' <summary>
    ''' Overload used while a transaction is open: looks up the one given trial and writes
    ''' courseSubTrialId2, not courseSubTrialId, handing tranObj to getDataTable with the
    ''' connection. It leaves courseSubTrialId2 unchanged when the all-terms choice is active.
    ''' </summary>
    Private Sub getCourseSubTrialId2(ByVal trial As String, ByVal tranObj As OleDb.OleDbTransaction)
        If cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 _
         And cboTerm.SelectedValue <> -9999 Then
            strQry = "SELECT CourseSubjectTrialId,TermId FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId =" & trial & ""
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                courseSubTrialId2 = dt.Rows(0)("CourseSubjectTrialId")
            Else
                courseSubTrialId2 = -1
            End If
        End If
    End Sub

    '----------------------------
End Class
