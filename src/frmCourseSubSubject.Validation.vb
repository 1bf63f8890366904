' Loads, checks and guards the sub-subject rows of one course subject's trial on a Windows form
' that reads an OLE DB database. Queries are built from the selected subject, assessment, term and
' trial combo values. fillGrid copies the stored rows into dgvCourseSubSubject and sizes its
' columns by the maxScoreVisible flag. isValidSave and isValidDelete run fixed chains of checks on
' grid state, max-mark totals, existing tools or mark entries, and uploaded marks; each check
' stops at the first failure after showing a message and moving focus. Helpers share form-level
' fields such as strQry, dt, courseSubTrialId and AssessmentId, so the order of calls matters, and
' the variants taking an OleDbTransaction let their reads run inside an open save.
Imports System.Data.OleDb
Imports System.Math

Partial Public Class frmCourseSubSubject
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Refreshes courseSubTrialId first, then reads that trial's sub-subjects joined to their
    ''' subject names. Negative values such as -9999, -9998 and -99999 in the combos act as
    ''' non-selections, so a new query is built only when both term and trial hold real ids.
    ''' </summary>
    Private Function getCourseSubToolData() As DataTable

        getCourseSubTrialId()

        If cboTerm.SelectedValue <> -9999 Then
            If cboTrial.SelectedValue <> -9998 And cboTrial.SelectedValue <> -99999 And cboTrial.SelectedValue <> -9999 Then
                ' Ordering by SubSubjectOrder keeps the grid row position in step with the stored
                ' order, which fillGrid numbers as position plus one.
                strQry = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USACourseSubSubjectTrial.MaxScore, USACourseSubSubjectTrial.SubSubjectOrder
FROM USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId
WHERE (((USACourseSubSubjectTrial.CourseSubjectTrialId)=" & courseSubTrialId & "))
ORDER BY USACourseSubSubjectTrial.SubSubjectOrder;
"

            ElseIf cboTrial.SelectedValue = -9998 Then

            ElseIf cboTrial.SelectedValue = -9999 Then

            End If

        End If

        dt = New DataTable
        ' The table is kept in the form-level dt as well as being returned, so fillGrid reaches
        ' the same table through both names.
        dt = getDataTable(strQry, conSchool)
        Return dt

    End Function

    ''' <summary>
    ''' Sets blView to True so isValidDelete can tell that a view has been loaded.
    ''' </summary>
    Private Sub fillGrid()
        dtCourseSubSubject = getCourseSubToolData()
        blView = True

        With dgvCourseSubSubject
            .Enabled = True
            .Rows.Clear()
            ' The grid starts with 25 blank rows for entry; the loop below adds a row whenever the
            ' result has more rows than the grid.
            .Rows.Add(25)

            If dtCourseSubSubject.Rows.Count > 0 Then

                For i = 0 To dtCourseSubSubject.Rows.Count - 1
                    If i >= .Rows.Count Then
                        .Rows.Add()
                    End If

                    ' After the loop, this field holds the id of the last row read.
                    CourseSubSubjectTrialId = dtCourseSubSubject.Rows(i)("CourseSubSubjectTrialId")
                    .Rows(i).Cells(cxCourseSubSubjectTrialId).Value = dtCourseSubSubject.Rows(i)("CourseSubSubjectTrialId")
                    ' The serial number comes from position, so the third result row shows 3.
                    .Rows(i).Cells(cxSlNo).Value = i + 1
                    .Rows(i).Cells(cxSubjectId).Value = dtCourseSubSubject.Rows(i)("SubjectId")
                    .Rows(i).Cells(cxSubject).Value = dtCourseSubSubject.Rows(i)("SubjectName")
                    .Rows(i).Cells(cxMaxScore).Value = dtCourseSubSubject.Rows(i)("MaxScore")
                    .Rows(i).Cells(cxSlOrder).Value = dtCourseSubSubject.Rows(i)("SubSubjectOrder")
                Next

            Else
                ' With no stored rows, the first row gets serial 1 and the subject cell takes
                ' focus, ready for new entry.
                dgvCourseSubSubject.Rows(0).DefaultCellStyle.BackColor = Color.White

                dgvCourseSubSubject.Rows(0).Cells(cxSlNo).Value = 1
                Me.dgvCourseSubSubject.ClearSelection()
                Me.dgvCourseSubSubject.Rows(0).Cells(cxSubject).Selected = True
                Me.dgvCourseSubSubject.Focus()
            End If

            dt.Dispose()
            ' Status and totals are recomputed after filling, so the total text boxes that
            ' isValidSave reads match the grid.
            Call updateGridStatus(dgvCourseSubSubject)
            Call calc_Total()

        End With

        ' The weights give one share per column, seven in all; hiding max score folds its weight
        ' into the subject column, so 3 plus 1 becomes 4.
        If maxScoreVisible = False Then
            dgvCourseSubSubject.Columns.Item(cxMaxScore).Visible = False
            uDgdSetColumnWidthAuto(dgvCourseSubSubject, New Double() {0, 0.5, 0, 4, 0, 0, 0})
        Else
            dgvCourseSubSubject.Columns.Item(cxMaxScore).Visible = True
            uDgdSetColumnWidthAuto(dgvCourseSubSubject, New Double() {0, 0.5, 0, 3, 1, 0, 0})
        End If

    End Sub

    Private Sub viewData()
        fillGrid()
    End Sub

    ''' <summary>
    ''' Returns True when no grid row carries a stored CourseSubSubjectTrialId, that is, nothing
    ''' saved to delete. Rows typed in but not yet saved do not count. The first row with an id sets
    ''' False and ends the loop.
    ''' </summary>
    Private Function gridNoDataDelete() As Boolean
        For i As Integer = 0 To dgvCourseSubSubject.RowCount - 1
            If dgvCourseSubSubject.Rows(i).Cells(cxCourseSubSubjectTrialId).Value <> Nothing Then
                gridNoDataDelete = False
                Exit For
            End If
            gridNoDataDelete = True
        Next

        If gridNoDataDelete = True Then
            Return True

        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' Returns True, after showing a message, when the sub-subjects of the selected subject already
    ''' have tools or mark entries in any trial of the selected assessment and term. _mode 1 gives
    ''' the save wording; any other value gives the delete wording.
    ''' </summary>
    Private Function isSubSubjectalreadyinuse(_mode As Integer)
        Dim uploadcount As Integer = 0
        Dim exttoolcount As Integer = 0
        ' The tag is cleared before getTrialId runs, and its value is then spliced into the IN
        ' list of the query below.
        cboTrial.Tag = Nothing
        getTrialId()
        strQry = "SELECT CourseSubjectTrialId,TermId FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId IN (" & cboTrial.Tag & ")"
        dt = New DataTable
        dt = getDataTable(strQry, conSchool)

        ' Each CourseSubjectTrial row leads to its sub-subject rows for the selected subject. Each
        ' of those rows adds at most one to each counter, so the counters count sub-subjects
        ' having tools or entries, not the tools or entries themselves.
        If dt.Rows.Count > 0 Then

            For j = 0 To dt.Rows.Count - 1
                strQry = "SELECT        CourseSubSubjectTrialId
                            FROM    USACourseSubSubjectTrial
                            WHERE   (CourseSubjectTrialId = " & dt.Rows(j).Item("CourseSubjectTrialId") & ") AND (CourseSubjectId = " & cboSubject.SelectedValue & ")"

                Dim dtsubsub As New DataTable
                dtsubsub = getDataTable(strQry, conSchool)
                If dtsubsub.Rows.Count > 0 Then

                    For i = 0 To dtsubsub.Rows.Count - 1
                        strQry = "SELECT       CourseSubSubjectTrialToolId
                                FROM       USACourseSubSubjectTrialTool
                                WHERE      (CourseSubSubjectTrialId = " & dtsubsub.Rows(i).Item("CourseSubSubjectTrialId") & ")"
                        Dim dubsubtoo As New DataTable
                        dubsubtoo = getDataTable(strQry, conSchool)
                        If dubsubtoo.Rows.Count > 0 Then
                            exttoolcount = exttoolcount + 1
                        End If
                    Next
                    For i = 0 To dtsubsub.Rows.Count - 1
                        strQry = "SELECT  SubSubjectTrialEntryId
                                FROM      USASubSubjectTrialMarkEntry
                                WHERE     (CourseSubSubjectTrialId = " & dtsubsub.Rows(i).Item("CourseSubSubjectTrialId") & ") AND (TermId = " & cboTerm.SelectedValue & ") AND (CourseSubjectId = " & cboSubject.SelectedValue & ")"
                        Dim dtupload As New DataTable
                        dtupload = getDataTable(strQry, conSchool)
                        If dtupload.Rows.Count > 0 Then
                            uploadcount = uploadcount + 1
                        End If

                    Next

                End If
            Next
        End If


        ' Mark entries take precedence over tools. Example: two sub-subjects, one with a tool and
        ' neither with entries, give exttoolcount 1 and uploadcount 0, so the tool message is
        ' shown.
        If uploadcount > 0 Then

            If _mode = 1 Then
                uMsgE("Cannot Save, Sub Subject entry already done")
                Return True
            Else
                uMsgE("Cannot Delete, Sub Subject entry already done")
                Return True
            End If

        ElseIf exttoolcount > 0 Then
            If _mode = 1 Then
                uMsgE("Cannot Save, Course Sub Subject Tool already set")


                Return True
            Else
                uMsgE("Cannot Delete, Course Sub Subject Tool already set")
                Return True
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each check shows its own message, moves focus and returns False; only when every check
    ''' passes is True returned. The cheap grid-state checks run before the database lookups.
    ''' </summary>
    Private Function isValidDelete() As Boolean

        If blView = False Then
            uMsgE("No data to delete")
            cboSection.Focus()
            Return False
        End If
        ' With a real term selected, an empty courseSubTrialId means no trial record was found for
        ' the current selection.
        If cboTerm.SelectedValue <> -9999 And courseSubTrialId = "" Then
            uMsgE("No data to delete")
            cboSection.Focus()
            Return False
        End If
        If gridNoDataDelete() = True Then
            uMsgE("No data to delete")
            dgvCourseSubSubject.ClearSelection()
            dgvCourseSubSubject.Rows(0).Cells(cxSubject).Selected = True
            dgvCourseSubSubject.Focus()
            Return False
        End If
        ' Mode 2 selects the delete wording of the in-use messages.
        If isSubSubjectalreadyinuse(2) = True Then
            btnDelete.Focus()
            Return False
        End If
        If validAllotment() = True Then
            uMsgE("Can't Delete; Subject already Uploaded.")
            btnView.Focus()
            Return False
        End If


        Return True

    End Function

    ''' <summary>
    ''' Walks grid rows from the top until the first row without a SubjectId. For each filled row it
    ''' queries USAUploadMark for the selected course subject with UploadStatus 'Y'. The query does
    ''' not depend on the row, so the result is True when the first row is filled and any uploaded
    ''' mark exists for that subject; an empty first row gives False.
    ''' </summary>
    Private Function validAllotment()
        Dim k As Integer = 0
        For i = 0 To dgvCourseSubSubject.Rows.Count - 1
            If dgvCourseSubSubject.Rows(i).Cells(cxSubjectId).Value <> Nothing Then
                Dim dtAllot As DataTable

                dtAllot = getDataTable("SELECT USAUploadMark.UploadId, USAUploadMark.CourseSubjectId, USAUploadMark.SubSubjectId, USAUploadMark.UploadStatus, USAUploadMark.TrialId, USAUploadMark.TermId
                            FROM USAUploadMark
                            WHERE (((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue & ")  AND ((USAUploadMark.UploadStatus)='Y') )", conSchool)

                If dtAllot.Rows.Count > 0 Then
                    k = 1
                End If
            Else
                Exit For
            End If
        Next
        If k = 1 Then
            Return True
        Else
            Return False

        End If

    End Function

    ''' <summary>
    ''' Locks the selectors and makes the grid read-only while isExistinTrialMarkEntryStatus is
    ''' True, and unlocks them otherwise. The early Return keeps the second block from running.
    ''' </summary>
    Private Sub DisableControls()
        If isExistinTrialMarkEntryStatus = True Then
            cboSection.Enabled = False
            cboCourse.Enabled = False
            cboSubject.Enabled = False
            cboAssessment.Enabled = False
            cboTerm.Enabled = False
            cboTrial.Enabled = False
            dgvCourseSubSubject.ReadOnly = True

            Return
        End If

        If isExistinTrialMarkEntryStatus = False Then
            cboSection.Enabled = True
            cboCourse.Enabled = True
            cboSubject.Enabled = True
            cboAssessment.Enabled = True
            cboTerm.Enabled = True
            cboTrial.Enabled = True
            dgvCourseSubSubject.ReadOnly = False
        End If

    End Sub

    ''' <summary>
    ''' Maps the selected CourseSubjectAssessmentId to its AssessmentId inside the given
    ''' transaction. The local dt shadows the form-level one, so the shared table is untouched. An
    ''' empty result makes Rows(0) throw.
    ''' </summary>
    Private Sub getAssessmentId(tranObj As OleDbTransaction)
        Dim dt As DataTable

        dt = getDataTable("SELECT USAAssessmentMaster.AssessmentId
FROM USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId
WHERE (((USACourseSubjectAssessment.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "));
", conSchool, tranObj)
        AssessmentId = dt.Rows(0)("AssessmentId")


    End Sub

    ''' <summary>
    ''' Same lookup without a transaction, for use in the max-mark check before any save begins.
    ''' </summary>
    Private Sub getAssessmentIdformaxccheck()
        Dim dt As DataTable

        dt = getDataTable("SELECT USAAssessmentMaster.AssessmentId
FROM USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId
WHERE (((USACourseSubjectAssessment.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "));
", conSchool)
        AssessmentId = dt.Rows(0)("AssessmentId")


    End Sub

    ''' <summary>
    ''' Calls getTermId, then asks whether any mark entry exists for the selected subject,
    ''' assessment, trial and term. OLE DB binds "?" placeholders by position, so the AddWithValue
    ''' calls must keep the same order as the WHERE clause. With no match ExecuteScalar yields
    ''' Nothing, the comparison with 1 fails, and False is returned.
    ''' </summary>
    Private Function isExistinSubSubjectMarkEntry() As Boolean
        Dim cmd = New OleDbCommand
        getTermId()
        Dim strQuery As String = "SELECT 1
FROM USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId
WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=?) AND ((USACourseSubjectTrial.CourseSubjectAssessmentId)=?) AND ((USACourseSubjectTrial.TrialId)=?) AND ((USACourseSubjectTrial.TermId)=?));"

        cmd = New OleDbCommand(strQuery, conSchool)
        cmd.Parameters.AddWithValue("?", cboSubject.SelectedValue)
        cmd.Parameters.AddWithValue("?", cboAssessment.SelectedValue)
        cmd.Parameters.AddWithValue("?", cboTrial.SelectedValue)
        cmd.Parameters.AddWithValue("?", cboTerm.SelectedValue)

        If cmd.ExecuteScalar = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets courseSubTrialId for the given trial id within the transaction, or to -1 when no row
    ''' exists, so a later query on that id matches nothing. When any combo holds a sentinel value,
    ''' the field keeps its earlier value.
    ''' </summary>
    Private Sub getCourseSubTrialIdforExist(trialid As Integer, tranobj As OleDbTransaction)
        If cboAssessment.SelectedValue <> -99999 And cboTrial.SelectedValue <> -99999 And cboTerm.SelectedValue <> -9999 Then
            strQry = "SELECT CourseSubjectTrialId,TermId FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId =" & trialid & ""
            dt = New DataTable
            dt = getDataTable(strQry, conSchool, tranobj)
            If dt.Rows.Count > 0 Then
                courseSubTrialId = dt.Rows(0)("CourseSubjectTrialId")
            Else
                courseSubTrialId = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like getCourseSubToolData, but resolves the trial from the trialid argument and reads
    ''' inside the given transaction.
    ''' </summary>
    Private Function checkExistingsave(trialid As Integer, tranobj As OleDbTransaction) As DataTable

        getCourseSubTrialIdforExist(trialid, tranobj)

        If cboTerm.SelectedValue <> -9999 Then
            If cboTrial.SelectedValue <> -9998 And cboTrial.SelectedValue <> -99999 And cboTrial.SelectedValue <> -9999 Then
                strQry = "SELECT USACourseSubSubjectTrial.CourseSubSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectTrialId, USACourseSubSubjectTrial.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USACourseSubSubjectTrial.MaxScore, USACourseSubSubjectTrial.SubSubjectOrder
FROM USASubjectMaster INNER JOIN USACourseSubSubjectTrial ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId
WHERE (((USACourseSubSubjectTrial.CourseSubjectTrialId)=" & courseSubTrialId & "))
ORDER BY USACourseSubSubjectTrial.SubSubjectOrder;
"

            ElseIf cboTrial.SelectedValue = -9998 Then

            ElseIf cboTrial.SelectedValue = -9999 Then

            End If

        End If

        dt = New DataTable
        dt = getDataTable(strQry, conSchool, tranobj)
        Return dt
    End Function

    ''' <summary>
    ''' Returns True, after a message and with the bad cell selected, when a row that has been
    ''' started is incomplete. With max score shown, a row counts as started if it has a subject id,
    ''' max score or stored id; the subject and a max score other than 0 are then required. Example:
    ''' a row with max score 10 and no subject gives "Select Subject".
    ''' </summary>
    Private Function isGridEmpty() As Boolean
        For Each row As DataGridViewRow In dgvCourseSubSubject.Rows   'Nothing entered in grid
            If maxScoreVisible = True Then
                If row.Cells(cxSubjectId).Value <> Nothing Or row.Cells(cxMaxScore).Value <> Nothing Or row.Cells(cxCourseSubSubjectTrialId).Value <> Nothing Then     'when user selected subject name
                    If row.Cells(cxSubjectId).Value Is Nothing Then
                        uMsgE("Select Subject")
                        dgvCourseSubSubject.ClearSelection()
                        row.Cells(cxSubject).Selected = True
                        dgvCourseSubSubject.Focus()
                        Return True
                    End If
                    If row.Cells(cxMaxScore).Value Is Nothing Then
                        uMsgE("Enter Max.Mark")
                        dgvCourseSubSubject.ClearSelection()
                        row.Cells(cxMaxScore).Selected = True
                        dgvCourseSubSubject.Focus()
                        Return True
                    ElseIf row.Cells(cxMaxScore).Value = 0 Then
                        uMsgE("Enter valid Max.Mark")
                        dgvCourseSubSubject.ClearSelection()
                        row.Cells(cxMaxScore).Selected = True
                        dgvCourseSubSubject.Focus()
                        Return True
                    End If
                    If row.Cells(cxSlOrder).Value Is Nothing Then

                    End If
                End If
            Else
                ' With max score hidden, a row counts as started if it has a subject id, order or
                ' stored id, and only the subject is required.
                If row.Cells(cxSubjectId).Value <> Nothing Or row.Cells(cxSlOrder).Value <> Nothing Or row.Cells(cxCourseSubSubjectTrialId).Value <> Nothing Then
                    If row.Cells(cxSubjectId).Value Is Nothing Then
                        uMsgE("Select Subject")
                        row.Cells(cxSubject).Selected = True
                        dgvCourseSubSubject.Focus()
                        Return True
                    End If

                    If row.Cells(cxSlOrder).Value Is Nothing Then

                    End If
                End If
            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns True when no row has a subject name. Unlike gridNoDataDelete, it counts unsaved rows
    ''' too.
    ''' </summary>
    Private Function gridNoData() As Boolean
        For i As Integer = 0 To dgvCourseSubSubject.RowCount - 1
            If dgvCourseSubSubject.Rows(i).Cells(cxSubject).Value <> Nothing Then
                gridNoData = False
                Exit For
            End If
            gridNoData = True
        Next

        If gridNoData = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' calc_Total runs first so the total text boxes reflect the grid. With max score hidden both
    ''' totals are 0 and the total checks pass.
    ''' </summary>
    Private Function isValidSave() As Boolean
        calc_Total()
        Dim TotSubjSubSubjTrialMaxScore As Integer
        Dim TotSubjTrialMaxScore As Integer
        If maxScoreVisible = True Then
            TotSubjSubSubjTrialMaxScore = Val(txtSubSubjectMaxMark.Text)
            TotSubjTrialMaxScore = Val(txtMaxMark.Text)
        Else
            TotSubjSubSubjTrialMaxScore = 0
            TotSubjTrialMaxScore = 0
        End If

        If dgvCourseSubSubject.Enabled = False Then
            uMsgE("No data to save")
            btnView.Focus()
            Return False

        End If
        If isGridEmpty() Then
            Return False

        ElseIf gridNoData() = True Then
            uMsgE("No data to save")
            dgvCourseSubSubject.ClearSelection()
            dgvCourseSubSubject.Rows(0).Cells(cxSubject).Selected = True
            dgvCourseSubSubject.Focus()

            Return False

        ElseIf cboTerm.SelectedValue <> -9999 And Val(TotSubjSubSubjTrialMaxScore) < Val(TotSubjTrialMaxScore) Then
            uMsgE("Total max.score of sub subject of '" & cboSubject.Text & "' is not equal to max.score set to the assessment '" & cboTrial.Text & "' for this subject")
            dgvCourseSubSubject.Rows(0).Cells(cxMaxScore).Selected = True
            Return False

        ElseIf cboTerm.SelectedValue <> -9999 And TotSubjSubSubjTrialMaxScore > TotSubjTrialMaxScore And cboTrial.SelectedValue <> -9998 And cboTrial.SelectedValue <> -9999 Then
            uMsgE("Total exceeds the limit")
            dgvCourseSubSubject.ClearSelection()
            dgvCourseSubSubject.Rows(0).Cells(cxMaxScore).Selected = True
            dgvCourseSubSubject.Focus()
            Return False
        ElseIf isSubSubjectalreadyinuse(1) = True Then
            btnSave.Focus()
            Return False
        ElseIf validAllotment() = True Then
            uMsgE("Can't Save; Subject already Uploaded.")
            btnSave.Focus()
            ' The grid is reloaded so it shows the stored rows after the rejected save.
            fillGrid()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads the trial's MaxMark inside the transaction. Exactly one matching row is required; any
    ''' other count returns Nothing, which a Double function returns as 0.
    ''' </summary>
    Private Function getMaxmarkTrial(Trialid As Integer, ByRef tranonj As OleDbTransaction) As Double
        strQry = "Select MaxMark from USACourseSubjectTrial Where CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & Trialid

        Dim dt As New DataTable
        dt = getDataTable(strQry, conSchool, tranonj)
        If dt.Rows.Count = 1 Then
            Return dt.Rows(0).Item("MaxMark")
        Else : Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Same MaxMark lookup without a transaction, for checks made before a save opens one.
    ''' </summary>
    Private Function getMaxmarkTrialmaxmarkcheck(Trialid As Integer) As Double
        strQry = "Select MaxMark from USACourseSubjectTrial Where CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & Trialid

        Dim dt As New DataTable
        dt = getDataTable(strQry, conSchool)
        If dt.Rows.Count = 1 Then
            Return dt.Rows(0).Item("MaxMark")
        Else : Return Nothing

        End If

    End Function


End Class
