' Loads and checks the trial (assessment) choices for merging marks, all from the current combo
' selections. The source trials go into the checked list chklbTrial and the target trial into
' cboTrial, and a custom list view is filled from combo rows and pre-checked from a saved id list.
' Each query is rebuilt from the combos and from form state (subjectIds, countSub) read right
' after SelectedSubjectsIds runs. isValidSave then walks an ordered chain of checks before a save:
' required selections, existing rank lists, the average-of-best count and whether marks are
' entered.
Imports System.Data.OleDb
Imports System.Windows.Forms.ListView

Partial Public Class frmAssessmentTrialMerge
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Fills the target trial combo with trials of the chosen assessment type and term for the
    ''' selected subjects. Trials that already have mark entries for this division are left out, so
    ''' the combo offers only trials that can still receive merged marks.
    ''' </summary>
    Private Sub fillTrialsInCmbo(Optional tranObj As OleDbTransaction = Nothing)
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        Call SelectedSubjectsIds()
        ' Every id must differ from the -99999 value that isValidSave reports as "Select ...";
        ' otherwise the combo is emptied.
        If cboTerm.SelectedValue <> -99999 And cboAssessPromo.SelectedValue <> -99999 And cboDivison.SelectedValue <> -99999 And subjectIds <> Nothing Then
            ' With the option combo enabled, the exclusion subquery also matches
            ' USATrialEntryBy.SubjectId to the chosen option. A trial already entered for some
            ' other option therefore stays selectable.
            If cboOption.Enabled = True Then
                Dim SQL As String
                SQL = "USATrialMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                                WHERE (((USACourseSubjectTrial.TrialId) Not In (SELECT USACourseSubjectTrial.TrialId FROM (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId
                                WHERE (((USATrialEntryBy.[DivisionId])=" & cboDivison.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId) In (" & subjectIds & ")) AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessPromo.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialEntryBy.SubjectId)=" & cboOption.SelectedValue & "))
                                )) AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessPromo.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & ")))"
                Call ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", SQL, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", tranObj)
            Else
                Dim SQL As String

                ' Same exclusion without the option filter: any mark entry in this division for
                ' these subjects, assessment type and term removes the trial.
                SQL = "USATrialMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId where USACourseSubjectAssessment.AssessmentId=" & cboAssessPromo.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId In (" & subjectIds & ") And USACourseSubjectTrial.TrialId  not in" & " (SELECT  USACourseSubjectTrial.TrialId from
                        USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId where DivisionId=" & cboDivison.SelectedValue & " And USATrialMarkEntry.CourseSubjectId In (" & subjectIds & ") and USACourseSubjectAssessment.AssessmentId=" & cboAssessPromo.SelectedValue & " and USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & ")"
                Call ucboFillBySort("distinct USACourseSubjectTrial.TrialId", "TrialName", SQL, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", tranObj)
            End If
        Else
            ' WHERE 1=2 returns no rows, so the combo ends up empty but bound with the same
            ' TrialId/TrialName columns.
            Call ucboFillBySort("distinct TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", tranObj)
        End If
    End Sub

    ''' <summary>
    ''' Reads MaxMark and CourseSubjectTrialId for the selected trial and term across the selected
    ''' subjects.
    ''' </summary>
    Private Sub getMaxMark()
        Call SelectedSubjectsIds()
        Dim dt As DataTable
        dt = getDataTable("Select MaxMark,CourseSubjectTrialId,CourseSubjectId from USACourseSubjectTrial INNER JOIN USACourseSubjectAssessment ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId where TrialId=" & cboTrial.SelectedValue & " and TermId=" & cboTerm.SelectedValue & " and USACourseSubjectAssessment.CourseSubjectId in (" & subjectIds & ") ", conSchool, Nothing)
        ' With several subjects the whole table is kept in GetMaxMarkDt for later per-subject use.
        ' With one subject the first row fills txtMaxMark, MaxMark and CourseSubjectTrailId. If no
        ' row comes back, those three keep their earlier values.
        If countSub > 1 Then
            GetMaxMarkDt = dt
        Else
            If dt.Rows.Count > 0 Then
                txtMaxMark.Text = dt.Rows(0)("MaxMark")
                MaxMark = dt.Rows(0)("MaxMark")
                CourseSubjectTrailId = dt.Rows(0)("CourseSubjectTrialId")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists the source trials of the chosen assessment type and term that have mark entries in the
    ''' selected division.
    ''' </summary>
    Private Sub fillTrialsInList()
        chklbTrial.DataSource = Nothing
        Call SelectedSubjectsIds()
        If cboTerm.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And subjectIds <> Nothing Then
            Dim dt As DataTable
            ' The derived table A gives one row per TrialEntryId in the division, and HAVING keeps
            ' a trial only when its joined row count equals countSub. Example: countSub = 2 and a
            ' trial with one entry row for each of the two subjects counts 2 and is listed. A
            ' trial entered for only one of them counts 1 and is omitted.
            dt = getDataTable(" Select USACourseSubjectTrial.TrialId,TrialName from  (USATrialMaster INNER JOIN (USACourseSubjectAssessment INNER JOIN  (USACourseSubjectTrial INNER JOIN USATrialMarkEntry On  USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) On  USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On   USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN  (select TrialEntryId from USATrialEntryBy  where DivisionId= " & cboDivison.SelectedValue & " group by TrialEntryId) A On " & " USATrialMarkEntry.TrialEntryId = A.TrialEntryId " & "  where USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & "And " & "  USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectAssessment.CourseSubjectId In (" & subjectIds & ") group by " & " USACourseSubjectTrial.TrialId,TrialName having  count( USACourseSubjectTrial.TrialId)=" & countSub, conSchool, Nothing)
            If dt.Rows.Count > 0 Then
                ' Binding the DataTable makes each chklbTrial item a row, which isDonemarkEntry
                ' reads through Items(i)("TrialId").
                chklbTrial.DataSource = dt
                chklbTrial.DisplayMember = "TrialName"
                chklbTrial.ValueMember = "USACourseSubjectTrial.TrialId"
            Else
                chklbTrial.DataSource = Nothing
                chklbTrial.Items.Clear()
            End If
        Else
            chklbTrial.DataSource = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs form setup in a fixed order, and the custom list view columns are built last.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call refreshForm()
        Call customok()
        Call listLoad()
    End Sub

    ''' <summary>
    ''' Sets up three columns: a narrow checkbox column, a zero-width Id column and a Name column.
    ''' listCheck matches saved ids against SubItems(1), the hidden Id, so the column order matters.
    ''' </summary>
    Private Sub listLoad()
        lstCustom.Columns.Clear()
        lstCustom.CheckBoxes = True
        lstCustom.Columns.Add("Select", 18)
        lstCustom.Columns.Add("Id", 0)
        lstCustom.Columns.Add("Name", 180)
        lstCustom.GridLines = False
        lstCustom.MultiSelect = False
        lstCustom.FullRowSelect = True
        lstCustom.View = System.Windows.Forms.View.Details
        lstCustom.HeaderStyle = ColumnHeaderStyle.None
    End Sub

    ''' <summary>
    ''' Rebuilds lstCustom from the rows of the given combo and checks the entries whose ids are
    ''' stored in dsCustom under the given Name.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)
        If Not IsNothing(arrayId) Then
            ' Array.Clear blanks the previous ids but keeps the array, so stale ids cannot check
            ' items if no row matches below.
            Array.Clear(arrayId, 0, arrayId.Length)
        End If
        lstCustom.Items.Clear()
        If cbo.Name = cboCourse.Name Then
            ' Starts at index 2, so the combo's first two rows are not offered. Column 0 of each
            ' row becomes the hidden Id and column 1 the Name.
            For i As Integer = 2 To cbo.Items.Count - 1
                Dim lsi As New ListViewItem
                lsi.SubItems.Add(cbo.Items(i)(0))
                lsi.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(lsi)
            Next
        Else
            For i As Integer = 2 To cbo.Items.Count - 1
                Dim lsi As New ListViewItem
                lsi.SubItems.Add(cbo.Items(i)(0))
                lsi.SubItems.Add(cbo.Items(i)(1))
                lstCustom.Items.Add(lsi)
            Next
        End If

        ' Every row whose Name matches is split on commas, so the last match wins. Example: Id
        ' "4,7" gives {"4","7"}.
        For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i)("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(i)("Id"), ",")
            End If
        Next

        ' The comparison is text to text, so "4" checks only the item whose Id subitem reads
        ' exactly "4".
        If Not IsNothing(arrayId) Then
            For i As Integer = 0 To arrayId.Length - 1
                For j As Integer = 0 To lstCustom.Items.Count - 1
                    If arrayId(i) = lstCustom.Items(j).SubItems.Item(1).Text Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Counts ticked entries one by one. isValidSave needs at least one ticked source trial.
    ''' </summary>
    Private Function CountTrialChecked() As Integer
        Dim cnt As Integer = 0
        For i As Integer = 0 To chklbTrial.Items.Count - 1
            If chklbTrial.GetItemChecked(i) = True Then
                cnt = cnt + 1
            End If
        Next
        CountTrialChecked = cnt
    End Function

    ''' <summary>
    ''' Runs the checks in order and stops at the first failure, which shows a message, moves focus
    ''' to the offending control and returns False.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            Call uMsgE(" Select Course")
            cboCourse.Focus()
            isValidSave = False
        ElseIf cboDivison.SelectedValue = -99999 Then
            Call uMsgE(" Select Division")
            cboDivison.Focus()
            isValidSave = False
        ElseIf cboTerm.SelectedValue = -99999 Then
            Call uMsgE(" Select Term")
            cboTerm.Focus()
            isValidSave = False
        ElseIf cboSubject.SelectedValue = -99999 Then
            Call uMsgE(" Select Subject")
            cboSubject.Focus()
            isValidSave = False
        ElseIf isValidOption() = True Then
            Call uMsgE(" Select Option")
            cboOption.Focus()
            isValidSave = False

        ElseIf cboAssessment.SelectedValue = -99999 Then
            Call uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            isValidSave = False
        ElseIf CountTrialChecked() = 0 Then
            Call uMsgE(" Select Assessment")
            chklbTrial.Focus()
            isValidSave = False
        ElseIf cboAssessPromo.SelectedValue = -99999 Then
            Call uMsgE(" Select Assessment Type")
            cboAssessPromo.Focus()
            isValidSave = False
        ElseIf cboTrial.SelectedValue = -99999 Then
            Call uMsgE(" Select Assessment")
            cboTrial.Focus()
            isValidSave = False
        ElseIf IsRankGeneratedSave(0) = True Then
            btnGenerate.Focus()
            isValidSave = False
        ElseIf rbtAvgofBest.Checked = True Then

            If String.IsNullOrWhiteSpace(txtAvgBest.Text) Then
                Call uMsgE(" Enter Avg of Best ")
                txtAvgBest.Focus()
                isValidSave = False
            ElseIf Val(txtAvgBest.Text) <= valuezero Then
                Call uMsgE(" Invalid Avg of Best ")
                txtAvgBest.Text = ""
                txtAvgBest.Focus()
                isValidSave = False
            ElseIf Not txtAvgBest.Text = "0" Then
                ' The best-of count cannot exceed the ticked trials. Example: 3 ticked and 4
                ' entered is rejected, while 3 ticked and 2 entered passes.
                If chklbTrial.CheckedItems.Count < Val(txtAvgBest.Text) Then
                    Call uMsgE("Avg of Best should be less than or equal to number of Assessments selected. ")
                    txtAvgBest.Text = ""
                    txtAvgBest.Focus()
                    isValidSave = False
                Else
                    isValidSave = True
                End If
            Else
                isValidSave = True
            End If
        ElseIf Not isValidGenerate() Then
            isValidSave = False

        ElseIf isLocked() = True Then
            btnGenerate.Focus()

            isValidSave = False
        Else
            isValidSave = True
        End If
    End Function


    ''' <summary>
    ''' Checks assessment, periodic and term rank lists in that order, and the first one found stops
    ''' the search. A nonzero isImport suppresses the messages and still returns True.
    ''' </summary>
    Private Function IsRankGeneratedSave(Optional isImport As Integer = 0) As Boolean

        If IsAssessmentRankSave() = True Then
            If isImport = 0 Then Call uMsgE("Can't Generate; Assessment Rank is already Generated")
            IsRankGeneratedSave = True
        ElseIf IsPeriodicRankSave() = True Then
            If isImport = 0 Then Call uMsgE("Can't Generate; Periodic Assessment Rank is already Generated")
            IsRankGeneratedSave = True
        ElseIf IsTermRankSave() = True Then
            If isImport = 0 Then Call uMsgE("Can't Generate; Term Rank is already Generated")
            IsRankGeneratedSave = True
        Else
            IsRankGeneratedSave = False
        End If
    End Function

    ''' <summary>
    ''' Looks for assessment rank rows for this term, course and target trial, limited to course
    ''' parts with PartId 1.
    ''' </summary>
    Private Function IsAssessmentRankSave() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            IsAssessmentRankSave = True
        Else
            IsAssessmentRankSave = False
        End If
    End Function

    ''' <summary>
    ''' Unlike the assessment check, any periodic rank for the course and term blocks the save,
    ''' whatever the trial.
    ''' </summary>
    Private Function IsPeriodicRankSave() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            IsPeriodicRankSave = True
        Else
            IsPeriodicRankSave = False
        End If
    End Function

    ''' <summary>
    ''' Any term rank for the course and term with PartId 1 parts blocks the save in the same way.
    ''' </summary>
    Private Function IsTermRankSave() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            IsTermRankSave = True
        Else
            IsTermRankSave = False
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the option combo is enabled and still holds -99999, so callers treat
    ''' True as "option missing".
    ''' </summary>
    Private Function isValidOption() As Boolean
        If cboOption.Enabled = True Then
            If cboOption.SelectedValue = -99999 Then
                isValidOption = True
            Else : isValidOption = False
            End If
        Else : isValidOption = False
        End If
    End Function

    ''' <summary>
    ''' Each source trial must already have marks, and isnotDoneMarkEntryTrial returning False is
    ''' reported as marks already entered for the target.
    ''' </summary>
    Private Function isValidGenerate() As Boolean
        If isDonemarkEntry() = False Then
            Call uMsgE(" Mark entry not done in this Assessment")
            isValidGenerate = False
        ElseIf isnotDoneMarkEntryTrial() = False Then
            Call uMsgE(" Mark entry Already Done In this Assessment")
            isValidGenerate = False
        Else
            isValidGenerate = True
        End If
    End Function

    ''' <summary>
    ''' Starts True and turns False if any ticked trial lacks mark entries for the division, term,
    ''' assessment type and subjects.
    ''' </summary>
    Private Function isDonemarkEntry() As Boolean
        isDonemarkEntry = True
        ' The loop does not stop at the first gap, so every ticked trial is queried. subjectIds is
        ' used as the last SelectedSubjectsIds call left it, because this method does not call it.
        For i As Int32 = 0 To chklbTrial.Items.Count - 1

            If chklbTrial.GetItemChecked(i) = True Then
                If isExistingRecord("USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId", "TrialId=" & chklbTrial.Items(i)("TrialId").ToString & " And DivisionId=" & cboDivison.SelectedValue & " And USATrialMarkEntry.TermId=" & cboTerm.SelectedValue & " and AssessmentId=" & cboAssessment.SelectedValue & " And USATrialMarkEntry.CourseSubjectId in (" & subjectIds & ")", Nothing) = False Then isDonemarkEntry = False
            End If
        Next
    End Function

End Class
