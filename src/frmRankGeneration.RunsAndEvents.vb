' Saves generated ranks as master and detail rows for three rank kinds (term, periodic assessment
' group and assessment, the last stored in the Trial tables) and handles the form's events.
' btnGenerate_Click loads the division, promotion setting and subjects, then validates. It opens
' one transaction on conSchool and runs rankGeneration, committing only if nothing throws. Each of
' the three generation subs reads percentile ranks and subject-wise rows, writes one master row
' per student and then one detail row per distinct CourseSubjectId. They share the form-level
' termRankListId, promotionSettingId and pgbRank. btnDelete_Click follows the same transaction
' pattern and picks its delete routine from the checked radio button.
Imports System.Data.OleDb
Partial Public Class frmRankGeneration
    Inherits System.Windows.Forms.Form

    '***************************Term Rank Generation********************

    Private Sub termRankGeneration(ByVal tranObj As OleDbTransaction)
        ' Both hashtables are replaced with new instances on every loop pass, so no keys carry
        ' over from one saved row to the next.
        Dim hRank As New Hashtable
        Dim hRankDet As New Hashtable
        Dim dtPerRank As DataTable
        Dim dtSub As DataTable
        Dim dtSubDet As DataTable

        Dim dRows() As DataRow
        Dim dRowsDet() As DataRow
        Dim rowIndex As Integer
        Dim rowDetailIndex As Integer

        ' dtPerRank gives one row per student with AdmissionNo, DivisionId, DivisionRank,
        ' CourseRank and the two percentile ranks; dtSub gives subject-wise rows keyed by
        ' CourseSubjectId and AdmissionNo, plus optional-subject ranks.
        dtPerRank = getPercentileRank(tranObj) 'Get Rank
        dtSub = getTermSubjectWiseData(tranObj) 'Get Subject
        dtSubDet = New DataTable
        ' ToTable(True, "CourseSubjectId") keeps only that column with duplicates removed; for
        ' example, subject rows 5, 5, 7 become the two rows 5 and 7, and every student gets one
        ' detail row for each of them.
        dtSubDet = dtSub.DefaultView.ToTable(True, "CourseSubjectId") 'Get Distinct Subjects
        ' Copying through the unfiltered, unsorted default view leaves the same distinct rows.
        dtSubDet = dtSubDet.DefaultView.ToTable ' From Distinct Subjects
        ' Reads are done at 90 percent; all master and detail writes happen before the bar moves
        ' to 95.
        pgbRank.Value = 90

        'Save Term Master
        For rowIndex = 0 To dtPerRank.Rows.Count - 1
            hRank = New Hashtable
            ' A new RankListId is fetched per student in the same transaction and kept in
            ' termRankListId so that each detail row below carries it as its parent key.
            termRankListId = mdlDatabase.getNewId("RankListId", "USATermRankList", conSchool, tranObj)
            hRank.Add("RankListId", termRankListId)
            hRank.Add("CourseId", cboCourse.SelectedValue)
            hRank.Add("PromotionSettingId", promotionSettingId)
            hRank.Add("TermId", cboTerm.SelectedValue)
            hRank.Add("AdmissionNo", dtPerRank.Rows(rowIndex)("AdmissionNo"))
            ' A division value of -9999 means no division filter, so the student is looked up by
            ' AdmissionNo alone; otherwise the row must also match the selected DivisionId. If
            ' nothing matches, dRows(0) throws and btnGenerate_Click rolls back the whole run.
            If CboDivison.SelectedValue = -9999L Then
                dRows = dtPerRank.Select(" AdmissionNo=" & dtPerRank.Rows(rowIndex)("AdmissionNo"))
            Else
                dRows = dtPerRank.Select(" AdmissionNo=" & dtPerRank.Rows(rowIndex)("AdmissionNo") & " and DivisionId=" & CboDivison.SelectedValue)
            End If
            ' Only the first matching row is used; a null DivisionRank is stored as DBNull.Value,
            ' while CourseRank and both percentile ranks are copied as they are, nulls included.
            hRank.Add("DivisionRank", IIf(IsDBNull(dRows(0)("DivisionRank")), DBNull.Value, dRows(0)("DivisionRank")))
            hRank.Add("CourseRank", dRows(0)("CourseRank"))
            hRank.Add("DivisionPercRank", dRows(0)("DivisionPerRank"))
            hRank.Add("CoursePercRank", dRows(0)("CoursePerRank"))

            ' The master row is saved before its detail loop, so every detail row written next
            ' refers to a RankListId that is already saved in this transaction.
            saveRecords("USATermRankList", hRank, "", conSchool, tranObj)

            'Save Term Detail 
            For rowDetailIndex = 0 To dtSubDet.Rows.Count - 1
                hRankDet = New Hashtable
                hRankDet.Add("RankListDetId", mdlDatabase.getNewId("RankListDetId", "USATermRankListDet", conSchool, tranObj))
                hRankDet.Add("RankListId", termRankListId)
                ' The filter joins this distinct subject to the current student; only the first
                ' matching row is used.
                dRowsDet = dtSub.Select("CourseSubjectId=" & dtSubDet.Rows(rowDetailIndex)("CourseSubjectId") & " And AdmissionNo=" & dtPerRank.Rows(rowIndex)("AdmissionNo"))
                ' A student with no row for this subject still gets a detail row with only the
                ' subject id and null ranks, so every student ends up with one detail row per
                ' distinct subject.
                If dRowsDet.Length = 0 Then
                    hRankDet.Add("CourseSubjectId", dtSubDet.Rows(rowDetailIndex)("CourseSubjectId"))
                    hRankDet.Add("DivisionRank", DBNull.Value)
                    hRankDet.Add("CourseRank", DBNull.Value)
                    hRankDet.Add("SubjectId", DBNull.Value)
                    hRankDet.Add("SubDivisionRank", DBNull.Value)
                    hRankDet.Add("SubCourseRank", DBNull.Value)
                Else
                    hRankDet.Add("CourseSubjectId", dRowsDet(0)("CourseSubjectId"))
                    hRankDet.Add("DivisionRank", IIf(IsDBNull(dRowsDet(0)("DivisionRank")), DBNull.Value, dRowsDet(0)("DivisionRank")))
                    hRankDet.Add("CourseRank", IIf(IsDBNull(dRowsDet(0)("CourseRank")), DBNull.Value, dRowsDet(0)("CourseRank")))
                    ' Only rows with SubjectStatus "O" fill SubjectId and the Sub ranks from the
                    ' option columns; any other status stores nulls for these three.
                    If dRowsDet(0)("SubjectStatus") = "O" Then
                        hRankDet.Add("SubjectId", IIf(IsDBNull(dRowsDet(0)("OptionSubjectId")), DBNull.Value, dRowsDet(0)("OptionSubjectId")))
                        hRankDet.Add("SubDivisionRank", IIf(IsDBNull(dRowsDet(0)("OptionDRank")), DBNull.Value, dRowsDet(0)("OptionDRank")))
                        hRankDet.Add("SubCourseRank", IIf(IsDBNull(dRowsDet(0)("OptionCRank")), DBNull.Value, dRowsDet(0)("OptionCRank")))
                    Else
                        hRankDet.Add("SubjectId", DBNull.Value)
                        hRankDet.Add("SubDivisionRank", DBNull.Value)
                        hRankDet.Add("SubCourseRank", DBNull.Value)
                    End If
                End If
                saveRecords("USATermRankListDet", hRankDet, "", conSchool, tranObj)
            Next
        Next

        ' Reached after every student's master and detail rows are written; the commit and the
        ' bar's move to 100 are in btnGenerate_Click.
        pgbRank.Value = 95

    End Sub

    '***************************Periodic Rank************************

    Private Sub periodicRankGeneration(ByVal tranObj As OleDbTransaction)
        Dim hRank As New Hashtable
        Dim hRankDet As New Hashtable
        Dim dtPerRank As New DataTable
        Dim dtSub As New DataTable
        Dim dtSubDet As DataTable
        Dim dRows() As DataRow
        Dim dRowsDet() As DataRow
        Dim rowIndex As Integer
        Dim rowDetailIndex As Integer
        dtPerRank = getPercentileRank(tranObj) 'Percentile Rank
        dtSub = getTermSubjectWiseData(tranObj) 'All Subject Wise Marks
        dtSubDet = New DataTable
        dtSubDet = dtSub.DefaultView.ToTable(True, "CourseSubjectId") 'Get Distinct Subjects
        dtSubDet = dtSubDet.DefaultView.ToTable ' From Distinct Subjects
        pgbRank.Value = 90
        'Save Term Master
        For rowIndex = 0 To dtPerRank.Rows.Count - 1
            hRank = New Hashtable
            ' Same master and detail pattern as term ranks, but written to the Periodic tables and
            ' with the periodic assessment id from CboAssessType added.
            termRankListId = mdlDatabase.getNewId("RankListId", "USAPeriodicRankList", conSchool, tranObj)
            hRank.Add("RankListId", termRankListId)
            hRank.Add("CourseId", cboCourse.SelectedValue)
            hRank.Add("PromotionSettingId", promotionSettingId)
            hRank.Add("TermId", cboTerm.SelectedValue)
            hRank.Add("AdmissionNo", dtPerRank.Rows(rowIndex)("AdmissionNo"))
            hRank.Add("PeriodicAssessmentId", CboAssessType.SelectedValue)
            If CboDivison.SelectedValue = -9999L Then
                dRows = dtPerRank.Select(" AdmissionNo=" & dtPerRank.Rows(rowIndex)("AdmissionNo"))
            Else
                dRows = dtPerRank.Select(" AdmissionNo=" & dtPerRank.Rows(rowIndex)("AdmissionNo") & " and DivisionId=" & CboDivison.SelectedValue)
            End If

            hRank.Add("DivisionRank", IIf(IsDBNull(dRows(0)("DivisionRank")), DBNull.Value, dRows(0)("DivisionRank")))
            hRank.Add("CourseRank", dRows(0)("CourseRank"))
            ' Unlike the term and trial versions, each percentile rank is converted to Decimal and
            ' added only when it is not null; a null leaves that key out of the hashtable instead
            ' of storing DBNull.
            If Not IsDBNull(dRows(0)("DivisionPerRank")) Then
                Dim DivisionPercRank As Decimal = dRows(0)("DivisionPerRank")
                hRank.Add("DivisionPercRank", DivisionPercRank)
            End If
            If Not IsDBNull(dRows(0)("CoursePerRank")) Then
                Dim CoursePercRank As Decimal = dRows(0)("CoursePerRank")
                hRank.Add("CoursePercRank", CoursePercRank)
            End If
            saveRecords("USAPeriodicRankList", hRank, "", conSchool, tranObj)

            'Save Term Detail 
            For rowDetailIndex = 0 To dtSubDet.Rows.Count - 1

                hRankDet = New Hashtable
                ' Detail ids come from USAPeriodicRankListDet, and the parent key is the periodic
                ' master id held in termRankListId.
                hRankDet.Add("RankListDetId", mdlDatabase.getNewId("RankListDetId", "USAPeriodicRankListDet", conSchool, tranObj))
                hRankDet.Add("RankListId", termRankListId)
                dRowsDet = dtSub.Select("CourseSubjectId=" & dtSubDet.Rows(rowDetailIndex)("CourseSubjectId") & " And AdmissionNo=" & dtPerRank.Rows(rowIndex)("AdmissionNo"))
                If dRowsDet.Length = 0 Then
                    hRankDet.Add("CourseSubjectId", dtSubDet.Rows(rowDetailIndex)("CourseSubjectId"))
                    hRankDet.Add("DivisionRank", DBNull.Value)
                    hRankDet.Add("CourseRank", DBNull.Value)
                    hRankDet.Add("SubjectId", DBNull.Value)
                    hRankDet.Add("SubDivisionRank", DBNull.Value)
                    hRankDet.Add("SubCourseRank", DBNull.Value)
                Else
                    hRankDet.Add("CourseSubjectId", dRowsDet(0)("CourseSubjectId"))
                    hRankDet.Add("DivisionRank", IIf(IsDBNull(dRowsDet(0)("DivisionRank")), DBNull.Value, dRowsDet(0)("DivisionRank")))
                    hRankDet.Add("CourseRank", IIf(IsDBNull(dRowsDet(0)("CourseRank")), DBNull.Value, dRowsDet(0)("CourseRank")))
                    If dRowsDet(0)("SubjectStatus") = "O" Then
                        hRankDet.Add("SubjectId", IIf(IsDBNull(dRowsDet(0)("OptionSubjectId")), DBNull.Value, dRowsDet(0)("OptionSubjectId")))
                        hRankDet.Add("SubDivisionRank", IIf(IsDBNull(dRowsDet(0)("OptionDRank")), DBNull.Value, dRowsDet(0)("OptionDRank")))
                        hRankDet.Add("SubCourseRank", IIf(IsDBNull(dRowsDet(0)("OptionCRank")), DBNull.Value, dRowsDet(0)("OptionCRank")))
                    Else
                        hRankDet.Add("SubjectId", DBNull.Value)
                        hRankDet.Add("SubDivisionRank", DBNull.Value)
                        hRankDet.Add("SubCourseRank", DBNull.Value)
                    End If
                End If

                saveRecords("USAPeriodicRankListDet", hRankDet, "", conSchool, tranObj)
            Next
        Next
        ' Periodic writes finish at 95 percent, the same point as term ranks.
        pgbRank.Value = 95

    End Sub

    '****************************Assessment Rank*********************

    Private Sub assessmentRankGeneration(ByVal tranObj As OleDbTransaction)
        Dim hRank As New Hashtable
        Dim hRankDet As New Hashtable
        Dim dtPerRank As DataTable
        Dim dtSub As DataTable
        Dim dtSubDet As DataTable

        Dim dRows() As DataRow
        Dim dRowsDet() As DataRow
        Dim rowIndex As Integer
        Dim rowDetailIndex As Integer
        dtPerRank = getPercentileRank(tranObj) 'Percentile Rank

        dtSub = getTermSubjectWiseData(tranObj) 'All Subject Wise Marks
        dtSubDet = New DataTable
        dtSubDet = dtSub.DefaultView.ToTable(True, "CourseSubjectId") 'Get Distinct Subjects
        dtSubDet = dtSubDet.DefaultView.ToTable ' From Distinct Subjects
        pgbRank.Value = 90
        'Save Term Master
        For rowIndex = 0 To dtPerRank.Rows.Count - 1
            hRank = New Hashtable
            ' Assessment ranks use the Trial tables, with CboAssessType's value saved as TrialId.
            termRankListId = mdlDatabase.getNewId("RankListId", "USATrialRankList", conSchool, tranObj)
            hRank.Add("RankListId", termRankListId)
            hRank.Add("CourseId", cboCourse.SelectedValue)
            hRank.Add("PromotionSettingId", promotionSettingId)
            hRank.Add("TermId", cboTerm.SelectedValue)
            hRank.Add("TrialId", CboAssessType.SelectedValue)
            hRank.Add("AdmissionNo", dtPerRank.Rows(rowIndex)("AdmissionNo"))
            If CboDivison.SelectedValue = -9999L Then
                dRows = dtPerRank.Select(" AdmissionNo=" & dtPerRank.Rows(rowIndex)("AdmissionNo"))
            Else
                dRows = dtPerRank.Select(" AdmissionNo=" & dtPerRank.Rows(rowIndex)("AdmissionNo") & " and DivisionId=" & CboDivison.SelectedValue)
            End If
            hRank.Add("DivisionRank", IIf(IsDBNull(dRows(0)("DivisionRank")), DBNull.Value, dRows(0)("DivisionRank")))
            hRank.Add("CourseRank", dRows(0)("CourseRank"))
            ' Percentile ranks are copied directly, so a null source value is saved as DBNull, as
            ' in the term version.
            hRank.Add("DivisionPercRank", dRows(0)("DivisionPerRank"))
            hRank.Add("CoursePercRank", dRows(0)("CoursePerRank"))

            saveRecords("USATrialRankList", hRank, "", conSchool, tranObj)

            'Save Term Detail 
            For rowDetailIndex = 0 To dtSubDet.Rows.Count - 1

                hRankDet = New Hashtable
                hRankDet.Add("RankListDetId", mdlDatabase.getNewId("RankListDetId", "USATrialRankListDet", conSchool, tranObj))
                hRankDet.Add("RankListId", termRankListId)
                dRowsDet = dtSub.Select("CourseSubjectId=" & dtSubDet.Rows(rowDetailIndex)("CourseSubjectId") & " And AdmissionNo=" & dtPerRank.Rows(rowIndex)("AdmissionNo"))
                If dRowsDet.Length = 0 Then
                    hRankDet.Add("CourseSubjectId", dtSubDet.Rows(rowDetailIndex)("CourseSubjectId"))
                    hRankDet.Add("DivisionRank", DBNull.Value)
                    hRankDet.Add("CourseRank", DBNull.Value)
                    hRankDet.Add("SubjectId", DBNull.Value)
                    hRankDet.Add("SubDivisionRank", DBNull.Value)
                    hRankDet.Add("SubCourseRank", DBNull.Value)
                Else

                    hRankDet.Add("CourseSubjectId", dRowsDet(0)("CourseSubjectId"))
                    hRankDet.Add("DivisionRank", IIf(IsDBNull(dRowsDet(0)("DivisionRank")), DBNull.Value, dRowsDet(0)("DivisionRank")))
                    hRankDet.Add("CourseRank", IIf(IsDBNull(dRowsDet(0)("CourseRank")), DBNull.Value, dRowsDet(0)("CourseRank")))
                    ' Optional-subject handling matches the term and periodic versions: only
                    ' status "O" stores the option subject and its ranks.
                    If dRowsDet(0)("SubjectStatus") = "O" Then
                        hRankDet.Add("SubjectId", IIf(IsDBNull(dRowsDet(0)("OptionSubjectId")), DBNull.Value, dRowsDet(0)("OptionSubjectId")))
                        hRankDet.Add("SubDivisionRank", IIf(IsDBNull(dRowsDet(0)("OptionDRank")), DBNull.Value, dRowsDet(0)("OptionDRank")))
                        hRankDet.Add("SubCourseRank", IIf(IsDBNull(dRowsDet(0)("OptionCRank")), DBNull.Value, dRowsDet(0)("OptionCRank")))
                    Else
                        hRankDet.Add("SubjectId", DBNull.Value)
                        hRankDet.Add("SubDivisionRank", DBNull.Value)
                        hRankDet.Add("SubCourseRank", DBNull.Value)
                    End If
                End If
                saveRecords("USATrialRankListDet", hRankDet, "", conSchool, tranObj)
            Next
        Next
        ' Trial writes also end at 95 percent before control returns.
        pgbRank.Value = 95

    End Sub

    ''' <summary>
    ''' After init, the Generate and Delete buttons are enabled only when isActionAvailable grants
    ''' save and delete rights for this form caption.
    ''' </summary>
    Private Sub frmRankGeneration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call init()
            btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            ' Any load failure is reported through errorTrap instead of stopping the form.
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' The refill runs only when cboCourse has focus, so changes made while another control
            ' is active do not refill the division and term lists.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    ' The divisions and terms are refilled only when a course value is selected.
                    If cboCourse.SelectedValue <> Nothing Then
                        fillDivision()
                        fillTerm()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub CboDivison_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboDivison.SelectedIndexChanged

    End Sub

    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            ' Same focus guard as the course combo: only a change made while cboTerm has focus
            ' refills the option combo.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    If cboTerm.SelectedValue <> Nothing Then
                        FillOptionCombo()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub rbnAssess_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnAssess.CheckedChanged
        ' Assessment mode shows the assessment combo and its required marker, relabels it and
        ' refills its items.
        If rbnAssess.Checked = True Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblStar.Visible = True
            lblAssess.Text = "Assessment"
            FillOptionCombo()
        End If
    End Sub

    Private Sub rbnPeriAssess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnPeriAssess.CheckedChanged
        ' Periodic mode uses the same combo as assessment mode, relabelled for assessment groups
        ' and refilled for this mode.
        If rbnPeriAssess.Checked = True Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblStar.Visible = True
            lblAssess.Text = "Periodic Assessment Group"
            FillOptionCombo()
        End If
    End Sub

    Private Sub rbnTerm_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnTerm.CheckedChanged
        ' Term mode hides the assessment combo and its marker without clearing or refilling its
        ' items.
        If rbnTerm.Checked = True Then
            lblAssess.Visible = False
            CboAssessType.Visible = False
            lblStar.Visible = False
        End If
    End Sub

    Private Sub btnGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerate.Click
        Dim tranObj As OleDbTransaction = Nothing
        Dim tranFlag As Boolean = False
        Try
            ' These lookups run before validation and outside any transaction, so they run even
            ' when isValidGenerate rejects the input.
            Call getDivisionId()
            Call getPromotionSetting()
            Call getSubjects()

            If isValidGenerate() Then
                pgbRank.Visible = True
                Cursor = Cursors.WaitCursor
                pgbRank.Value = 10
                Call getGradeTypeCholastic()
                ' Terminated students are read into AvoidAdmnNo before the transaction is opened.
                AvoidAdmnNo = getTerminatedStudent()
                ' tranFlag records that a transaction is open, so the catch block rolls back only
                ' after BeginTransaction has succeeded.
                tranObj = conSchool.BeginTransaction
                tranFlag = True
                rankGeneration(tranObj) 'Called Rank Generation for each form
                pgbRank.Value = 100
                ' The commit comes after rankGeneration and the bar reaching 100, so all rank rows
                ' are saved together or not at all.
                tranObj.Commit()
                uMsgI("Successfully generated")
                pgbRank.Visible = False
                tranFlag = False
                Cursor = Cursors.Default
            End If

        Catch ex As Exception

            ' Rollback undoes every master and detail row written in this run; the cursor is
            ' restored whether or not a transaction was open.
            If tranFlag Then
                tranObj.Rollback()
                pgbRank.Visible = False
            End If
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDbTransaction = Nothing
        Dim tranFlag As Boolean = False
        Try
            Call getDivisionId()
            ' isValidDelete runs after getDivisionId and before the user is asked to confirm.
            If isValidDelete() Then
                ' If the user declines, the sub exits before any transaction is opened.
                If uMsgBoxDelete(cnstFormCaption, "Rank") = False Then Exit Sub
                Cursor = Cursors.WaitCursor
                tranObj = conSchool.BeginTransaction
                tranFlag = True
                ' The checked radio button picks the delete routine; anything other than term or
                ' periodic goes to the trial deletion.
                If rbnTerm.Checked = True Then
                    Call deleteTermGeneration(tranObj)
                    ' After deleting, the combo for the deleted scope is set to -99999.
                    cboTerm.SelectedValue = -99999
                ElseIf rbnPeriAssess.Checked = True Then
                    Call deletePeriodicGeneration(tranObj)
                    CboAssessType.SelectedValue = -99999
                Else
                    Call deleteTrialGeneration(tranObj)
                    CboAssessType.SelectedValue = -99999
                End If
                tranObj.Commit()
                tranFlag = False
                uMsgI("Deleted Successfully")
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ' As in generation, rollback happens only while tranFlag shows the transaction is open
            ' and uncommitted.
            If tranFlag Then
                tranObj.Rollback()
            End If
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Call refreshForm()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub rbnAssess_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnAssess.KeyDown
        ' Pressing Enter on the assessment radio button moves focus to the course combo.
        If e.KeyValue = Keys.Enter Then
            cboCourse.Focus()
        End If
    End Sub
End Class
