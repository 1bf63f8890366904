' Validation and guard checks for the tool mark entry grid run before saving, importing, exporting
' or deleting marks. Grid checks scan dgvToolMarkEntry from row 2 down, using column 4 for the
' presence flag ("P" or "A") and column 2 for the admission number; colIndex, entryMethod ("M" or
' "G") and cboPart.Tag decide which columns count. Database checks query conSchool to find out
' whether rank lists, trial mark entries or criteria mark entries already exist for the selected
' course, term and assessment. When a check finds a problem it shows a message through uMsgE and
' moves focus, so callers only need to act on the Boolean result.
Imports System.Data.OleDb

Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Restores the normal look of one grid row after it loses the selection highlight, so
    ''' isAllDataEntered calls it on the previously current row before highlighting another. Indexes
    ''' -1, 0 and 1 are skipped, so the two top rows and a missing current row are never recoloured.
    ''' </summary>
    Private Sub SetRowDefaultColor(ByVal Rowindex As Integer)
        With dgvToolMarkEntry
            Dim tempColIndex As Integer = 0
            Dim admno As Int64
            If Rowindex <> -1 And Rowindex <> 0 And Rowindex <> 1 Then
                ' Even rows get white and odd rows get a light tint, giving alternating row bands.
                If Rowindex Mod 2 = 0 Then
                    For c = 0 To .Columns.Count - 1 : .Rows(Rowindex).Cells(c).Style.BackColor = Color.White : Next
                Else
                    For c = 0 To .Columns.Count - 1 : .Rows(Rowindex).Cells(c).Style.BackColor = Color.FromArgb(234, 239, 238) : Next
                End If
                ' The peach shading of the mark columns is applied only when flagDelete is nonzero
                ' and a part is selected in cboPart.
                If flagDelete <> 0 And cboPart.Tag <> Nothing Then
                    For c = 4 To colIndex
                        If cboPart.Tag <> gcnstPart1Id And entryMethod = "M" Then
                            ' With tempColIndex starting at 0, column 4 is skipped, column 5 is
                            ' shaded and tempColIndex becomes 6. Columns 6 and 7 then match
                            ' tempColIndex or tempColIndex + 1 and are skipped, column 8 is
                            ' shaded, and so on. The result is every third column from 5 onward
                            ' (5, 8, 11, ...).
                            If c <> tempColIndex And c <> tempColIndex + 1 And c <> 4 Then
                                .Rows(Rowindex).Cells(c).Style.BackColor = Color.FromArgb(251, 240, 230)
                                tempColIndex = c + 1
                            End If
                        Else
                            .Rows(Rowindex).Cells(c).Style.BackColor = Color.FromArgb(251, 240, 230)
                        End If
                    Next
                    If cboPart.Tag <> gcnstPart1Id Then
                        ' In parts other than part 1, the cell at colIndex + 5 is also shaded, and
                        ' gets a lavender colour instead when the row's admission number is in
                        ' htdesList.
                        .Rows(Rowindex).Cells(colIndex + 5).Style.BackColor = Color.FromArgb(251, 240, 230)
                        admno = .Rows(Rowindex).Cells(2).Value
                        If htdesList.Contains(admno) Then
                            .Rows(Rowindex).Cells(colIndex + 5).Style.BackColor = Color.FromArgb(185, 173, 220)
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Checks every mark cell in columns 5 to colIndex of rows 2 onward and asks the user about the
    ''' first gap found. It returns True if the user chooses Yes or no gap exists, and False if the
    ''' user chooses No.
    ''' </summary>
    Private Function isAllDataEntered() As Boolean
        Dim msgBxResult As Object
        Dim tcIndex As Integer
        Dim trRowIndex As Integer = 0
        With dgvToolMarkEntry
            ' The current row is saved before the scan so its default colour can be restored after
            ' the selection jumps to the empty cell.
            trRowIndex = .CurrentCell.RowIndex
            For r = 2 To .Rows.Count - 1
                For c = 5 To colIndex
                    ' In mark mode only rows whose column 4 is "P" are checked, and a cell counts
                    ' as empty when it is Nothing or DBNull.
                    If entryMethod = "M" And .Rows(r).Cells(4).Value = "P" Then
                        If .Rows(r).Cells(c).Value Is Nothing Then
                            tcIndex = c
                            msgBxResult = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " + cnstFormCaption + " Replace ")
                        ElseIf IsDBNull(.Rows(r).Cells(c).Value) Then
                            tcIndex = c
                            msgBxResult = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " + cnstFormCaption + " Replace ")
                        End If
                    ElseIf entryMethod = "G" AndAlso .Rows(r).Cells(c).Value = -99999 Then
                        tcIndex = c
                        msgBxResult = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " + cnstFormCaption + " Replace ")
                    End If
                    ' One answer ends the whole scan: Yes accepts all remaining gaps without
                    ' asking again.
                    If msgBxResult = vbYes Then
                        isAllDataEntered = True
                        Exit Function
                    ElseIf msgBxResult = vbNo Then
                        ' On No, the empty cell becomes the selected and current cell and the grid
                        ' takes focus. The old row gets its default colour back and the new row is
                        ' highlighted through SetSelectionColor.
                        .ClearSelection()
                        .Rows(r).Cells(tcIndex).Selected = True
                        .CurrentCell = .Rows(r).Cells(tcIndex)
                        .Focus()
                        SetRowDefaultColor(trRowIndex)
                        SetSelectionColor(r)
                        isAllDataEntered = False
                        Exit Function
                    End If
                Next
            Next
            isAllDataEntered = True
        End With
    End Function

    ''' <summary>
    ''' Works like isAllDataEntered but checks one result column per row, starting from row 0 and
    ''' only on rows marked "P". It returns True unless the user answers No to the prompt.
    ''' </summary>
    Private Function CheckEmptyCell() As Boolean
        Dim msgBxResult As Object
        Dim tcIndex As Integer
        With dgvToolMarkEntry
            For r = 0 To .Rows.Count - 1
                If .Rows(r).Cells(4).Value = "P" Then
                    ' Mark mode looks at column colIndex + 1 and grade mode at column colIndex +
                    ' 3. An entryMethod other than "M" or "G" checks nothing.
                    If entryMethod = "M" Then
                        If .Rows(r).Cells(colIndex + 1).Value Is Nothing Then
                            tcIndex = colIndex + 1
                            msgBxResult = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " + cnstFormCaption + " Replace ")
                        End If
                    ElseIf entryMethod = "G" Then
                        If .Rows(r).Cells(colIndex + 3).Value Is Nothing Then
                            tcIndex = colIndex + 3
                            msgBxResult = MsgBox("Some mark entries are missing! Do you want to continue ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Confirm " + cnstFormCaption + " Replace ")
                        End If
                    End If
                    If msgBxResult = vbYes Then
                        Return True
                    ElseIf msgBxResult = vbNo Then
                        ' On No, the grid selects column 5 of the offending row rather than the
                        ' empty column itself, and the current cell is left unchanged.
                        .ClearSelection()
                        .Rows(r).Cells(5).Selected = True : .Focus()
                        Return False
                    End If
                End If
            Next
            Return True
        End With
    End Function

    ''' <summary>
    ''' Returns True when the tool setup for the assessment is not usable and a message has already
    ''' been shown, and False when saving may go on. It also sets toolNo to the number of tools as a
    ''' side effect.
    ''' </summary>
    Private Function isValidTool() As Boolean
        Dim tempDt As New DataTable
        Dim tTtlMaxMark As Double = 0
        tempDt = getCourseSubjectTrialTools(Nothing, "")
        ' Only part 1 sums the tool maximum marks. For example, tools with MaxMark 20 and 30 total
        ' 50, which passes when txtMaxMark holds 50 and fails when it holds 45.
        If cboPart.Tag = gcnstPart1Id Then
            For r As Integer = 0 To tempDt.Rows.Count - 1
                tTtlMaxMark = tTtlMaxMark + tempDt.Rows(r).Item("MaxMark")
            Next
        Else
            tTtlMaxMark = 0
        End If

        toolNo = tempDt.Rows.Count
        ' Having no tools at all is reported first, for any part.
        If tempDt.Rows.Count = 0 Then
            uMsgE("Set Tool for selected assessment")
            Return True
        ElseIf cboPart.Tag = gcnstPart1Id AndAlso tTtlMaxMark <> Val(txtMaxMark.Text) Then
            uMsgE("Total max.score of tools of '" & cboSubject.Text & "' is not equal to max.score set to the assessment '" & cboTrial.Text & "' for this subject")
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shared guard for save (isImport 0), export (1) and import (any other value). It returns True
    ''' only when no rank list, trial mark entry or criteria mark entry blocks the action.
    ''' </summary>
    Private Function checkMarkEntryDone(Optional isImport As Integer = 0) As Boolean
        ' The code is remapped for IsRankGeneratedSave: save 0 stays 0, export 1 becomes 2, and
        ' import becomes 1. For export, IsRankGeneratedSave therefore prints nothing, and the
        ' "Can't Export" message below is shown instead.
        If IsRankGeneratedSave(If(isImport = 0, 0, If(isImport = 1, 2, 1))) = True Then
            If isImport = 1 Then uMsgE("Can't Export; Rank is already Generated")
            btnSave.Focus() : Return False
        End If
        If trialMarkEntryDone() Then
            If isImport = 0 Then
                uMsgE("Cannot Save; Assessment Mark entry already done")
            ElseIf isImport = 1 Then
                uMsgE("Cannot Export; Assessment Mark entry already done")
            Else
                uMsgE("Cannot Import; Assessment Mark entry already done")
            End If
            ' Only the trial-entry case calls initSet before returning.
            initSet()
            btnSave.Focus() : Return False
        ElseIf isCriteriaMarkEntryDone() Then
            If isImport = 0 Then
                uMsgE("Cannot Save; Criteria Mark entry already done")
            ElseIf isImport = 1 Then
                uMsgE("Cannot Export; Criteria Mark entry already done")
            Else
                uMsgE("Cannot Import; Criteria Mark entry already done")
            End If

            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs the save preconditions in a fixed order, and the first failure shows its message, sets
    ''' focus and returns False. Because isValidTool reports a problem with True, its True result
    ''' blocks the save here.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If isValidTool() Then
            initSet()
            btnSave.Focus() : Return False
        ElseIf String.IsNullOrWhiteSpace(dtpDate.Value) Then
            uMsgE(" Select Date")
            cboDivision.Focus() : Return False
        ElseIf isSubSubjectSettingsDone() Then
            uMsgE("Cannot Save; Sub Subject Mark Entry already done")
            btnSave.Focus() : Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Looks up the PartId of the selected course part and blocks only when it is part 1 and a rank
    ''' list already exists. When nothing blocks, it returns False because no value is assigned.
    ''' </summary>
    Private Function IsRankGeneratedSave(Optional isImport As Integer = 0) As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USAPartMaster.PartId
                    FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId
                    WHERE (((USACoursePart.CoursePartId)=" & cboPart.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            ' Assessment, periodic and term ranks are tried in that order, and only the first
            ' match is reported. Its message depends on isImport: 0 for save, 1 for import, and no
            ' message for other values.
            If dt.Rows(0)("PartId") = gcnstPart1Id Then
                If IsAssessmentRankSave() Then
                    If isImport = 0 Then
                        uMsgE("Can't Save; Assessment Rank is already Generated")
                    ElseIf isImport = 1 Then
                        uMsgE("Can't Import; Assessment Rank is already Generated")
                    End If
                    Return True
                ElseIf IsPeriodicRankSave() Then
                    If isImport = 0 Then
                        uMsgE("Can't Save; Periodic Assessment Rank is already Generated")
                    ElseIf isImport = 1 Then
                        uMsgE("Can't Import; Periodic Assessment Rank is already Generated")
                    End If
                    Return True
                ElseIf IsTermRankSave() Then
                    If isImport = 0 Then
                        uMsgE("Can't Save; Term Rank is already Generated")
                    ElseIf isImport = 1 Then
                        uMsgE("Can't Import; Term Rank is already Generated")
                    End If
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Looks for trial rank list details for the selected term, course and trial, limited to
    ''' subjects of part 1. Any row means an assessment rank exists.
    ''' </summary>
    Private Function IsAssessmentRankSave() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same existence test against periodic rank lists, matched on course and term only, so a
    ''' periodic rank for any trial in the term blocks the action.
    ''' </summary>
    Private Function IsPeriodicRankSave() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Same existence test against term rank lists, also matched on course and term only.
    ''' </summary>
    Private Function IsTermRankSave() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Delete-side copy of IsRankGeneratedSave: same part lookup and the same order of rank checks,
    ''' with the message always worded for deletion.
    ''' </summary>
    Private Function IsRankGeneratedDelete() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USAPartMaster.PartId
                    FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId
                    WHERE (((USACoursePart.CoursePartId)=" & cboPart.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            If dt.Rows(0)("PartId") = gcnstPart1Id Then
                If IsAssessmentRankDelete() Then
                    uMsgE("Can't Delete; Assessment Rank is already Generated")
                    Return True
                ElseIf IsPeriodicRankDelete() Then
                    uMsgE("Can't Delete; Periodic Assessment Rank is already Generated")
                    Return True
                ElseIf IsTermRankDelete() Then
                    uMsgE("Can't Delete; Term Rank is already Generated")
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Existence check for trial rank lists by term, course and trial for part 1 subjects, used on
    ''' the delete path.
    ''' </summary>
    Private Function IsAssessmentRankDelete() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Existence check for periodic rank lists by course and term for part 1 subjects, used on the
    ''' delete path.
    ''' </summary>
    Private Function IsPeriodicRankDelete() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Existence check for term rank lists by course and term for part 1 subjects, used on the
    ''' delete path.
    ''' </summary>
    Private Function IsTermRankDelete() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as any student in the grid has criteria mark entries linked to tool
    ''' mark entries of the current trial entry. getIds runs before trialEntryId is read in the
    ''' loop.
    ''' </summary>
    Private Function isCriteriaMarkEntryDone() As Boolean
        getIds(Nothing)
        Dim ToolCount As Integer = 0
        For i As Integer = 0 To dgvToolMarkEntry.Rows.Count - 1
            ' Rows without an admission number in column 2 are skipped.
            If dgvToolMarkEntry.Rows(i).Cells(2).Value IsNot Nothing Then
                Dim logQry As String = "SELECT DISTINCT 1 FROM USAToolMarkEntryDet INNER JOIN USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId WHERE (((USAToolMarkEntryDet.TrialEntryDetId)IN (SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntryDet
                              WHERE (((USATrialMarkEntryDet.TrialEntryId) =?) And ((USATrialMarkEntryDet.AdmissionNo) =?)))))"

                Dim command = New OleDbCommand(logQry, conSchool)
                ' OleDb binds "?" placeholders by position, not by name, so the parameters must be
                ' added in the same order as the placeholders: trial entry id first, then
                ' admission number.
                command.Parameters.AddWithValue("@TrialEntryId", trialEntryId)
                command.Parameters.AddWithValue("@AdmissionNo", CLng(dgvToolMarkEntry.Rows(i).Cells(2).Value))
                ' SELECT DISTINCT 1 returns 1 when a linked criteria row exists. When nothing
                ' matches, the result does not equal 1 and the loop moves on to the next student.
                If command.ExecuteScalar = 1 Then
                    ToolCount = 1
                    Return True
                End If
            End If
        Next
        If ToolCount = 0 Then
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as one row from index 2 onward has something to save, meaning it is
    ''' marked absent or has a value in its result column. The "No data to save" message appears
    ''' only when dataExistCheck is 1.
    ''' </summary>
    Private Function isValidEntry(dataExistCheck As Integer) As Boolean
        With dgvToolMarkEntry
            For r = 2 To .Rows.Count - 1
                If .Rows(r).Cells(4).Value = "A" Then
                    Return True
                End If
                ' Mark mode reads the result from column colIndex + 1 and any other mode from
                ' column colIndex + 3, the same columns CheckEmptyCell uses.
                If entryMethod = "M" Then
                    If .Rows(r).Cells(colIndex + 1).Value IsNot Nothing Then
                        Return True
                    End If
                ElseIf Not (IsNothing(.Rows(r).Cells(colIndex + 3).Value)) Then
                    Return True
                End If
            Next
            If dataExistCheck = 1 Then
                uMsgE("No data to save")
                btnSave.Focus()
                Return False
            Else
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of the subject ids in cboSubject and loads assessment and
    ''' trial settings for all of them. The result is kept in the form-level dt and also returned.
    ''' </summary>
    Private Function getSubjectDetails() As DataTable
        Dim subjectDetails As String = String.Empty
        For si As Integer = 0 To cboSubject.Items.Count - 1
            ' The entry with id -99999 is left out, so items 12, -99999 and 15 give "12,15," and
            ' then "12,15" once the trailing comma is trimmed.
            If cboSubject.Items(si)(0) <> -99999 Then
                subjectDetails = subjectDetails & cboSubject.Items(si)(0) & ","
            End If
        Next
        subjectDetails = subjectDetails.TrimEnd(","c)
        Dim courseSubjectTrialQry As String = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, TermId, TrialId, MaxMark, CourseSubjectTrialId FROM  USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId  WHERE CourseSubjectId In(" & subjectDetails & ")"
        dt = getDataTable(courseSubjectTrialQry, conSchool, Nothing)
        Return dt
    End Function

End Class
