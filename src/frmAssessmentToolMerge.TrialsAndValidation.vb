' Fills the trial checklist and tool combo used to merge non-promotion assessment marks into a
' promotion trial, and checks the form before generation. SelectedSubjectsIds turns the subject
' combo into the shared fields subjectIds (comma-separated ids) and countSub. fillTrialsInList,
' fillTool and getMaxMark refresh those fields first; the mark-entry checks read whatever the last
' refresh left. isValidSave runs its checks in a fixed order and stops at the first failure,
' handing lock and rank checks to isLocked and IsRankGeneratedSave. Queries are built by
' concatenating combo SelectedValue ids, with -99999 meaning nothing is selected.
Imports System.Data.OleDb
Partial Public Class frmAssessmentToolMerge
    Inherits System.Windows.Forms.Form

#Region "Checked List box, combo and text box"
    ''' <summary>
    ''' Lists the trials that have non-null tool marks under a non-promotion assessment for the
    ''' chosen course, division, term, tool and subjects, and also collects their ids into
    ''' TrialNonPromIds.
    ''' </summary>
    Private Sub fillTrialsInList()
        ' Unbinds first so a stale list never stays on screen when the guard below fails.
        chklbTrial.DataSource = Nothing
        ' The query below reads subjectIds and countSub, so they are rebuilt from the current
        ' subject selection.
        SelectedSubjectsIds()
        ' Reset so TrialNonPromIds stays empty when no trial qualifies or the guard fails.
        TrialNonPromIds = ""
        ' In VB an empty string equals Nothing, so an empty subjectIds also skips the query.
        If cboTerm.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And subjectIds <> Nothing Then
            ' The derived table A holds distinct trial ids that pass every filter; the HAVING
            ' clause keeps a trial only when its row count in A equals countSub.
            Dim dtTrials As DataTable = getDataTable("SELECT A.TrialId, USATrialMaster.TrialName, Count(A.TrialId) AS CountOfTrialId
                                FROM (SELECT DISTINCT USACourseSubjectTrial.TrialId FROM (USATrialMarkEntryDet 
                                INNER JOIN USATrialEntryBy ON USATrialMarkEntryDet.TrialEntryId = USATrialEntryBy.TrialEntryId)
                                INNER JOIN (((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)
                                INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectAssessment ON USATrialMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId)
                                ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial 
                                ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool 
                                ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN USAToolMarkEntryDet ON 
                                USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId
                                WHERE (((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectAssessment.[ConsiderPromotion])=" & strSQL("N") & ") AND ((USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & ")) 
                                AND ((USACourseSubjectTrial.[TermId])=" & cboTerm.SelectedValue & ") AND ((USATrialEntryBy.[DivisionId])=" & cboDivison.SelectedValue & ") AND ((USACoursePart.[CourseId])=" & cboCourse.SelectedValue & ") AND ((USACourseSubjectTrialTool.ToolId)=" & cboTool.SelectedValue & ")
                                AND ((USAToolMarkEntryDet.Mark) Is Not Null)) ) AS A INNER JOIN USATrialMaster ON A.TrialId = USATrialMaster.TrialId
                                GROUP BY A.TrialId, USATrialMaster.TrialName
                                HAVING (((Count(A.TrialId))=" & countSub & "))", conSchool, Nothing)
            If dtTrials.Rows.Count > 0 Then
                chklbTrial.DataSource = dtTrials
                chklbTrial.DisplayMember = "TrialName"
                chklbTrial.ValueMember = "USACourseSubjectTrial.TrialId"
                ' Joins ids with commas and no trailing comma, e.g. trials 4, 7 and 9 give
                ' "4,7,9", ready for an SQL In list.
                For i As Integer = 0 To dtTrials.Rows.Count - 1
                    If i <> dtTrials.Rows.Count - 1 Then
                        TrialNonPromIds = TrialNonPromIds & dtTrials.Rows(i).Item("TrialId") & ","
                    Else
                        TrialNonPromIds = TrialNonPromIds & dtTrials.Rows(i).Item("TrialId")
                    End If
                Next
            Else
                chklbTrial.DataSource = Nothing
                ' Items can only be cleared after the DataSource has been set to Nothing.
                chklbTrial.Items.Clear()
            End If
        Else
            chklbTrial.DataSource = Nothing
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Fills cboTool with the distinct tools that have at least one non-null mark under a
    ''' non-promotion assessment for the selected subjects and assessment.
    ''' </summary>
    Private Sub fillTool(Optional ByVal tranObj As OleDbTransaction = Nothing)
        cboTool.DataSource = Nothing
        cboTool.Items.Clear()
        ' The tool query filters on subjectIds, so it is rebuilt first.
        SelectedSubjectsIds()
        If cboAssessment.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USAToolMaster.ToolId", "USAToolMaster.ToolName", "USAToolMaster INNER JOIN (((USACourseSubjectAssessment
                                INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)
                                INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId)
                                INNER JOIN USAToolMarkEntryDet ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId
                                WHERE ( ((USACourseSubjectAssessment.ConsiderPromotion)=" & strSQL("N") & ") AND ((USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & "))) AND ((USAToolMarkEntryDet.Mark) Is Not Null) " & _
                                " AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ")", cboTool, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' The condition 1=2 matches no rows, so the same fill routine leaves the combo empty
            ' when no assessment is chosen.
            ucboFillBySort("DISTINCT USAToolMaster.ToolId", "USAToolMaster.ToolName", "USAToolMaster where 1=2", cboTool, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Builds subjectIds and countSub from cboSubject in one of three ways: -9999 takes every
    ''' listed subject, -9998 takes the custom list in customSubjectId, and any other value is a
    ''' single subject id.
    ''' </summary>
    Private Sub SelectedSubjectsIds()
        ' Cleared first so every branch starts from an empty list.
        subjectIds = ""
        If cboSubject.SelectedValue = -9999 Then
            ' Starts at index 2, so the first two combo items are never included.
            For i As Integer = 2 To cboSubject.Items.Count - 1
                Dim subjectrow As DataRowView
                subjectrow = cboSubject.Items(i)
                If i <> cboSubject.Items.Count - 1 Then
                    subjectIds = subjectIds & subjectrow.Item("Id") & ","
                Else
                    subjectIds = subjectIds & subjectrow.Item("Id")
                End If
            Next
            ' With 5 combo items, items 2 to 4 are joined and countSub is 3.
            countSub = cboSubject.Items.Count - 2
        ElseIf cboSubject.SelectedValue = -9998 Then
            subjectIds = customSubjectId
            ' Counts the ids by splitting on commas, e.g. "12,15" gives 2; an empty
            ' customSubjectId still splits into one element, giving countSub 1.
            Dim subid As String() = customSubjectId.Split(",")
            countSub = subid.Count

        Else
            subjectIds = cboSubject.SelectedValue
            countSub = 1
        End If

    End Sub

    ''' <summary>
    ''' Reads MaxMark and CourseSubjectTrialId for the selected promotion trial and term across the
    ''' selected subjects.
    ''' </summary>
    Private Sub getMaxMark()
        SelectedSubjectsIds()

        Dim dt As DataTable = getDataTable("Select MaxMark,CourseSubjectTrialId,CourseSubjectId from USACourseSubjectTrial INNER JOIN USACourseSubjectAssessment ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId where TrialId=" & cboTrial.SelectedValue & " and TermId=" & cboTerm.SelectedValue & " and USACourseSubjectAssessment.CourseSubjectId in (" & subjectIds & ") ", conSchool, Nothing)
        ' With several subjects the whole table is kept in GetMaxMarkDt for per-subject use; with
        ' one subject the first row fills txtMaxMark, MaxMark and CourseSubjectTrailId.
        If countSub > 1 Then
            GetMaxMarkDt = dt
        Else
            ' When nothing is found the earlier max mark and trial id values are left unchanged.
            If dt.Rows.Count > 0 Then
                txtMaxMark.Text = dt.Rows(0).Item("MaxMark")
                MaxMark = dt.Rows(0).Item("MaxMark")
                CourseSubjectTrailId = dt.Rows(0).Item("CourseSubjectTrialId")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sets up the shared frmSelect picker to show teaching staff only (TeachingStaff&lt;&gt;0),
    ''' ordered by name, then opens it as a modal dialog.
    ''' </summary>
    Private Sub SelectTeacher()
        With frmSelect
            .LoadSelectDet("StaffID", "Name", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Staffs"
            .currOrderBy = "Name"
            .IsExtendedSearch = False
            ' popupPosition decides where the picker opens (90 or 425 pixels right of the form's
            ' left edge) and which caption it shows.
            If popupPosition = "EnteredBy" Then
                .currLeft = Location.X + 90
            Else
                .currLeft = Location.X + 425
            End If
            .currTop = Location.Y + 200
            .currConn = conSchool
            .currWhere = "TeachingStaff<>0"
            .currFormHW(310, 350)
            If popupPosition = "EnteredBy" Then
                .currCapName1 = "Entered By"
            Else
                .currCapName1 = "Checked By"
            End If

            .currColWidth(8, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Each check shows its message, focuses the control to fix and returns False. The order
    ''' matters: plain selection checks run before the database-backed lock and rank checks, which
    ''' show their own messages.
    ''' </summary>
    Private Function isValidSave() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboDivison.SelectedValue = -99999 Then
            uMsgE(" Select Division")
            cboDivison.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            uMsgE(" Select Subject")
            cboSubject.Focus()
            Return False
        ElseIf isValidOption() Then
            uMsgE(" Select Option")
            cboOption.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTool.SelectedValue = -99999 Then
            uMsgE(" Select Tool")
            cboTool.Focus()
            Return False
        ElseIf CountTrialChecked() = 0 Then
            uMsgE(" Select Assessment")
            chklbTrial.Focus()
            Return False
        ElseIf cboAssessPromo.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessPromo.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf isLocked() Then
            btnGenerate.Focus()
            Return False
        ElseIf IsRankGeneratedSave() Then
            btnGenerate.Focus()
            Return False
        ElseIf rbtAvgofBest.Checked = True Then
            If String.IsNullOrWhiteSpace(txtAvgBest.Text) Then
                uMsgE(" Enter Avg of Best ")
                txtAvgBest.Focus()
                Return False
            ElseIf Val(txtAvgBest.Text) <= valuezero Then
                uMsgE(" Invalid Avg of Best ")
                txtAvgBest.Text = ""
                txtAvgBest.Focus()
                Return False
            ElseIf txtAvgBest.Text = "0" Then
                Return True
            ElseIf chklbTrial.CheckedItems.Count < Val(txtAvgBest.Text) Then
                uMsgE("Avg of Best should be less than or equal to number of Assessments selected. ")
                txtAvgBest.Text = ""
                txtAvgBest.Focus()
                Return False
            End If
            Return True
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as an assessment, periodic or term rank list exists, checked in that
    ''' order. The message names the first list found. A non-zero isImport suppresses the messages
    ''' so callers can check quietly.
    ''' </summary>
    Private Function IsRankGeneratedSave(Optional ByVal isImport As Integer = 0) As Boolean
        If IsAssessmentRankSave() = True Then
            If isImport = 0 Then
                uMsgE("Can't Generate; Assessment Rank is already Generated")
            End If
            Return True
        ElseIf IsPeriodicRankSave() = True Then
            If isImport = 0 Then
                uMsgE("Can't Generate; Periodic Assessment Rank is already Generated")
            End If
            Return True
        ElseIf IsTermRankSave() = True Then
            If isImport = 0 Then
                uMsgE("Can't Generate; Term Rank is already Generated")
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when rank rows exist for the selected term, course and promotion trial, limited to
    ''' subjects whose course part has PartId 1.
    ''' </summary>
    Private Function IsAssessmentRankSave() As Boolean
        Dim RankDt As New DataTable
        RankDt = getDataTable("SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If RankDt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Unlike the assessment check, this one matches on course and term only, so any periodic rank
    ''' list in the term blocks generation whatever trial is selected.
    ''' </summary>
    Private Function IsPeriodicRankSave() As Boolean
        Dim RankDt As New DataTable
        RankDt = getDataTable("SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If RankDt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Matches on course and term only, limited to PartId 1 subjects, the same as the periodic
    ''' check.
    ''' </summary>
    Private Function IsTermRankSave() As Boolean
        Dim RankDt As New DataTable
        RankDt = getDataTable("SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool, Nothing)
        If RankDt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' A disabled option combo never blocks saving; an enabled one blocks only while unselected.
    ''' </summary>
    Private Function isValidOption() As Boolean
        If cboOption.Enabled = True Then
            If cboOption.SelectedValue = -99999 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Counts the checked trials one by one through GetItemChecked.
    ''' </summary>
    Private Function CountTrialChecked() As Integer
        Dim intCount As Integer = 0
        For i As Integer = 0 To chklbTrial.Items.Count - 1
            If chklbTrial.GetItemChecked(i) = True Then
                intCount = intCount + 1
            End If
        Next
        Return intCount
    End Function

    ''' <summary>
    ''' Returns False if any checked non-promotion trial has no mark entry for the division, term,
    ''' assessment and subjects; with nothing checked it returns True.
    ''' </summary>
    Private Function isDonemarkEntry() As Boolean
        Dim isRecordPresent As Boolean = True
        For i As Integer = 0 To chklbTrial.Items.Count - 1
            If chklbTrial.GetItemChecked(i) = True Then
                'Check Done Mark Entry for Current Trial.
                If isExistingRecord("USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId", "TrialId=" & chklbTrial.Items(i).Item("TrialId").ToString & " And DivisionId=" & cboDivison.SelectedValue & " And USATrialMarkEntry.TermId=" & cboTerm.SelectedValue & " and AssessmentId=" & cboAssessment.SelectedValue & " And USATrialMarkEntry.CourseSubjectId in (" & subjectIds & ")", Nothing) = False Then
                    'No Record Found
                    isRecordPresent = False
                End If
            End If
        Next
        Return isRecordPresent
    End Function

    ''' <summary>
    ''' The reverse of a record check: True when the selected promotion trial under cboAssessPromo
    ''' has no mark entry yet for the division, term and current subjectIds.
    ''' </summary>
    Private Function isnotDoneMarkEntryTrial() As Boolean
        If isExistingRecord("USACourseSubjectAssessment  INNER JOIN (USACourseSubjectTrial INNER JOIN (USATrialMarkEntry INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId)  On USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId", "TrialId=" & cboTrial.SelectedValue & " And DivisionId=" & cboDivison.SelectedValue & " And USATrialMarkEntry.TermId=" & cboTerm.SelectedValue & " And " _
                              & "AssessmentId=" & cboAssessPromo.SelectedValue & " And USATrialMarkEntry.CourseSubjectId In (" & subjectIds & ")", Nothing) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Power id 1 skips every lock check. Other users are blocked by the first of the allotment,
    ''' mark-entry lock, date lock or date-and-user lock checks that returns True.
    ''' </summary>
    Private Function isLocked() As Boolean
        ' Reset so the last test below only fires when a check in this call has set tempFinalId.
        tempFinalId = -1
        If gLoginUserPowerId = 1 Then
            Return False
        Else
            If checkMarkEntryAllot() = True Then
                uMsgE("User has no power To Generate this data")
                Return True
            ElseIf checkMarkEntryLock() = True Then
                uMsgE("User has no power To Generate this data")
                Return True
            ElseIf checkDateEntryLock() = True Then
                uMsgE("User has no power to Generate this data")
                Return True
            ElseIf checkDateAndUserLock() And Not tempFinalId = -1 Then
                uMsgE("User has no power to Generate this data")
                Return True
            End If
        End If
        Return False
    End Function

End Class
