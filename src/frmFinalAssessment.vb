' Turns raw trial marks into weighted assessment marks, term totals and grades for the selected
' course, term and subject, and can also remove them. The section, course, term and subject combos
' are filled in a cascade, and every query reads its filters from their selected values. Generate
' checks the selection, refuses if rank lists already exist or the promotion flags are mixed, and
' then runs GenerateConvertedMarks inside one transaction; Delete runs deleteConvertMarks the same
' way. Results go to three tables: USACourseFinalOverAll, which holds one row per student and
' subject, USACourseFinalTerm, which holds one row per term under it, and
' USACourseFinalAssessment, which holds one row per assessment under that. The class-level dt and
' cmd are reused by the query helpers, and flagGenerate and flagDelete carry the outcome back to
' the button handlers.
Option Explicit On

Imports System.Data.OleDb

''' <summary>
''' None of the queries take their filters as parameters; each one reads the combos directly, so the
''' combos must be filled, in cascade order, before any query method runs.
''' </summary>
Public Class frmFinalAssessment
    ''' <summary>
    ''' A scratch table shared by several query helpers. getGrade, getTrialMarkDetails,
    ''' isExistInFinalAssessment, getFinalSettingsAssessmentTrials and checkConsiderPromotion each
    ''' replace it with their own result, so a caller has to keep the returned reference and must
    ''' not read the field again later.
    ''' </summary>
    Dim dt As New DataTable
    Dim flag As Integer
    ''' <summary>
    ''' A shared command object. It is re-created for each scalar or non-query statement, always on
    ''' conSchool and, where one is given, on the caller's transaction.
    ''' </summary>
    Dim cmd As New OleDbCommand
    ''' <summary>
    ''' The grid always shows at least this many rows, blank ones included. fillGrid appends more
    ''' rows only when the query returns more than this.
    ''' </summary>
    Const cnstGridMinRows As Byte = 15
    ''' <summary>
    ''' These are the column indexes for Subject, Assessment Type and Weightage. The CellPainting
    ''' handler assumes the subject column is index 0.
    ''' </summary>
    Const cxSubject As Byte = 0
    Const cxAssessment As Byte = 1
    Const cxWeightage As Byte = 2
    ''' <summary>
    ''' This is set to 1 by GenerateConvertedMarks as soon as any student has mark rows for any
    ''' assessment. btnGenerate_Click reads it to choose between the success message and the no-data
    ''' message.
    ''' </summary>
    Dim flagGenerate As Integer
    ''' <summary>
    ''' This is set to 1 by deleteConvertMarks when nothing matched. btnDelete_Click shows its
    ''' success message only while this is still 0.
    ''' </summary>
    Dim flagDelete As Integer = 0
    ''' <summary>
    ''' Used as the key for the save and delete permission checks and as the title of the delete
    ''' confirmation.
    ''' </summary>
    Dim cnstFormCaption As String = "Termly Conversion"

#Region "Form Level Settings"
    ''' <summary>
    ''' Form-level setup runs first, then the resettable state, so Load and the Refresh button share
    ''' refreshForm.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Puts the form back to its starting state: an empty grid, refilled combos, the hidden
    ''' progress controls, the stored rounding choice, cleared flags and buttons enabled according
    ''' to permissions.
    ''' </summary>
    Private Sub refreshForm()
        initGrid()
        initCombo()
        cboSection.Select()
        ' -99999 is the value the rest of the form treats as "nothing selected" for section,
        ' course and term.
        cboSection.SelectedValue = -99999
        uVisibleControls(False, pbPeriodicalAssessment, lblpbPercent, lblpbSubject)
        lblpbSubject.Text = ""

        Dim feFrom As String
        ' Reads the stored rounding choice that saveSettings writes. In VB, comparing a String to
        ' Nothing with = is true for both Nothing and an empty string, so a missing setting falls
        ' back to two decimals.
        feFrom = getFormSettings(Name, "ROUNDING-FORMAT-METHOD", conReg, Nothing)
        If feFrom = Nothing Then
            setFormat(2)
        Else
            setFormat(feFrom)
        End If

        ' Both flags are cleared so a message left over from an earlier Generate or Delete cannot
        ' be shown.
        flagGenerate = 0
        flagDelete = 0
        btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' The order matters, because each fill reads the selected value of the combo filled just
    ''' before it: course depends on section, term on course, and subject on term and course.
    ''' </summary>
    Private Sub initCombo()
        fillSection()
        fillCourse()
        fillTerm()
        fillSubject()
    End Sub

    ''' <summary>
    ''' 0 selects whole-number rounding, 1 selects one decimal, and any other value selects two
    ''' decimals; the chosen button is shown in bold. roundOption later reads which button is
    ''' checked, and saveSettings stores it.
    ''' </summary>
    Private Sub setFormat(ByVal rdFt As Integer)
        If rdFt = 0 Then
            rbRoundZero.Checked = True
            rbRoundOne.Checked = False
            rbRoundTwo.Checked = False
            rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        ElseIf rdFt = 1 Then
            rbRoundOne.Checked = True
            rbRoundZero.Checked = False
            rbRoundTwo.Checked = False
            rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        Else
            rbRoundTwo.Checked = True
            rbRoundOne.Checked = False
            rbRoundZero.Checked = False
            rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        End If
    End Sub

#End Region

#Region "Function Related to Combo"
    Private Sub fillSection()
        cboSection.DataSource = Nothing
        ' Sections are listed in SlOrder order. refreshForm then forces the selection to -99999.
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
    End Sub

    Private Sub fillCourse()
        CboCourse.DataSource = Nothing
        ' While no section is chosen, the WHERE 1=2 filter matches nothing, so the course combo is
        ' rebuilt without any course rows.
        If cboSection.SelectedValue = -99999L Then
            ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2" & cboSection.SelectedValue, CboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, CboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Only terms that have at least one configured trial for a subject assessment in this course's
    ''' part gcnstPart1Id are offered. The inner joins drop terms with no trials, and DISTINCT is
    ''' folded into the key field because the joins repeat a term once for each trial.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        If CboCourse.SelectedValue = -99999L Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            Dim strSQL As String
            strSQL = " USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                "INNER JOIN  USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                "INNER JOIN  USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
                "ON USATermMaster.TermId = USACourseSubjectTrial.TermId  " & _
                "WHERE USACoursePart.CourseId=" & CboCourse.SelectedValue & " AND USACoursePart.PartId=" & gcnstPart1Id

            ' Terms are ordered by TermOrder; the SQL text is the FROM/WHERE part handed to
            ' ucboFillBySort.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", strSQL, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Offers the subjects that have trials in the chosen term. The value member is
    ''' CourseSubjectId, not SubjectId, and every later query treats the subject combo values as
    ''' CourseSubjectIds.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        ' The bound source is removed first and then any loose items are cleared, so no entries
        ' from the previous term stay in the list.
        cboSubject.Items.Clear()
        If cboTerm.SelectedValue = -99999L Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            ' While no term is selected, the mandatory-subject marker stays visible.
            lblSubjectMandatory.Visible = True
        Else
            Dim strSQL As String
            strSQL = " USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                "INNER JOIN  USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                "INNER JOIN  USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
                "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
                " WHERE((USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & ") And (USACoursePart.PartId =" & gcnstPart1Id & ") And (USACoursePart.CourseId =" & CboCourse.SelectedValue & "))"
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "SubjectName", strSQL, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
            lblSubjectMandatory.Visible = False
        End If
    End Sub

#End Region

#Region "Function Related to GridView"
    ''' <summary>
    ''' Rebuilds the display-only grid: three read-only columns, the assessment column filling the
    ''' spare width, no user editing, sorting or resizing, and 15 blank rows.
    ''' </summary>
    Private Sub initGrid()
        gvAssessment.Columns.Clear()
        gvAssessment.Rows.Clear()
        uDgdfillHeader(gvAssessment, New String() {"Subject", "Assessment Type", "Weightage"})
        uDgdSetColumnWidthAuto(gvAssessment, New Double() {3, 4, 2})
        udgdColumnAlign(gvAssessment, DataGridViewContentAlignment.MiddleLeft, New Integer() {1, 0})
        udgdColumnAlign(gvAssessment, DataGridViewContentAlignment.MiddleCenter, New Integer() {2})
        ' Sorting is turned off on all three columns, because the merged-subject painting relies
        ' on rows staying in SubjectName order.
        udgdColumnNotSortable(gvAssessment, New Integer() {1, 2, 0})
        With gvAssessment
            .Columns(cxAssessment).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Columns(cxAssessment).ReadOnly = True
            .Columns(cxWeightage).ReadOnly = True
            .Columns(cxSubject).ReadOnly = True
            .Rows.Add(cnstGridMinRows)
            .ClearSelection()
        End With
    End Sub

    ''' <summary>
    ''' Previews what Generate will process. It lists each subject and assessment that has
    ''' final-setting rows for the selected term, with its weightage. DISTINCT collapses the repeats
    ''' that come from joining through every trial of a setting.
    ''' </summary>
    Private Sub fillGrid()
        Dim s As String
        Dim dt As New DataTable
        Dim dtSubject As New DataTable
        flagGenerate = 0
        s = "SELECT DISTINCT USACourseFinalSetting.FinalSettingId, USACourseSubjectAssessment.CourseSubjectId, USAAssessmentMaster.AssessmentId, USACourseSubjectAssessment.Weightage, " & _
            " USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort " & _
            "From USASubjectMaster INNER Join  (((USACoursePart INNER Join USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER Join " & _
            "(USAAssessmentMaster INNER Join  USACourseSubjectAssessment On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON " & _
            "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER Join  (USACourseFinalSetting INNER Join (USACourseFinalSettingDet INNER Join " & _
            "USACourseSubjectTrial On USACourseFinalSettingDet.TrialId = USACourseSubjectTrial.TrialId) ON  (USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) " & _
            "And (USACourseFinalSetting.TermId = USACourseSubjectTrial.TermId) And (USACourseFinalSetting.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)) " & _
            "ON  USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
            "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId  " & _
            "Where ((USACoursePart.PartId =" & gcnstPart1Id & ") And (USACoursePart.CourseId =" & CboCourse.SelectedValue & ") And (USACourseFinalSetting.TermId =" & cboTerm.SelectedValue & ")"
        ' When the subject value is -9999, every other item's CourseSubjectId goes into an IN
        ' list; otherwise only the selected one is used.
        If cboSubject.SelectedValue = -9999L Then
            Dim strSubjectIds As String
            strSubjectIds = String.Empty
            For c As Integer = 0 To cboSubject.Items.Count - 1
                If cboSubject.Items(c)(0) <> -9999L Then
                    strSubjectIds = strSubjectIds & cboSubject.Items(c)(0) & ","
                End If
            Next
            ' Removes the trailing comma, so "12,15," becomes "12,15".
            strSubjectIds = strSubjectIds.TrimEnd(CChar(","))
            ' The closing parentheses finish the IN list, the And group and the outer WHERE group
            ' opened in the base query.
            s = s & " And (USACourseSubjectAssessment.CourseSubjectId In(" & strSubjectIds & ")))"
        Else
            s = s & " And (USACourseSubjectAssessment.CourseSubjectId =" & cboSubject.SelectedValue & "))"
        End If
        ' Sorting by SubjectName keeps rows of the same subject next to each other, which is what
        ' the CellPainting merge depends on.
        s = s & " ORDER BY SubjectName,AssessmentShort"

        dt = getDataTable(s, conSchool, Nothing)
        With gvAssessment
            ' The old rows are cleared and the 15-row padding is restored before the results are
            ' written from the top.
            .Rows.Clear()
            .Rows.Add(cnstGridMinRows)
            For r As Integer = 0 To dt.Rows.Count - 1
                ' Once the padding is used up, extra rows are added one at a time, so 20 results
                ' give a 20-row grid.
                If r >= .Rows.Count Then .Rows.Add()
                .Rows(r).Cells(cxSubject).Value = dt.Rows(r).Item("SubjectName")
                .Rows(r).Cells(cxAssessment).Value = dt.Rows(r).Item("AssessmentShort")
                .Rows(r).Cells(cxWeightage).Value = dt.Rows(r).Item("Weightage")
            Next
        End With
    End Sub

#End Region
    ''' <summary>
    ''' Loads the grade bands (GradeId with MinPercentage to MaxPercentage) for the grade type of
    ''' the course's part, and reads them inside the caller's transaction. The result goes through
    ''' the shared dt field.
    ''' </summary>
    Private Function getGrade(ByVal tranObj As OleDbTransaction) As DataTable
        Dim strSQL As String
        strSQL = "Select USAGradeMaster.GradeId, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage" & _
                " FROM USACoursePart INNER JOIN USAGradeMaster On USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId" & _
                " WHERE USACoursePart.CourseId=" & CboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id
        dt = getDataTable(strSQL, conSchool, tranObj)
        getGrade = dt
    End Function

    ''' <summary>
    ''' Stores 0, 1 or 2 to match the checked rounding button, which is the same coding that
    ''' setFormat reads back on refresh.
    ''' </summary>
    Private Sub saveSettings()
        If rbRoundZero.Checked Then
            SaveFormSettings(Name, "ROUNDING-FORMAT-METHOD", 0, conReg, Nothing)
        ElseIf rbRoundOne.Checked Then
            SaveFormSettings(Name, "ROUNDING-FORMAT-METHOD", 1, conReg, Nothing)
        Else
            SaveFormSettings(Name, "ROUNDING-FORMAT-METHOD", 2, conReg, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Passing isDelete 0 checks for Generate and passing 1 checks for Delete; the value only picks
    ''' the wording of the rank message. The checks run in order (section, course, term, existing
    ''' rank lists), and the first failure shows its message, moves focus and returns False.
    ''' </summary>
    Private Function isValidGenerate(Optional ByVal isDelete As Integer = 0) As Boolean
        If cboSection.SelectedValue = -99999L Then
            uMsgE(" Select Section")
            cboSection.Focus()
            Return False
        ElseIf CboCourse.SelectedValue = -99999L Then
            uMsgE(" Select Course")
            CboCourse.Focus()
            Return False
        ElseIf (cboTerm.SelectedValue = -99999L) Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf isDelete = 0 Then
            If IsRankGeneratedSave() Then
                btnGenerate.Focus()
                Return False
            End If
        ElseIf isDelete = 1 Then
            If IsRankGeneratedSave(1) Then
                btnGenerate.Focus()
                Return False
            End If
        End If
        Return True
    End Function

#Region "Generate Check"

    ''' <summary>
    ''' Checks trial rank lists first, then periodic ones, then term ones, and stops at the first
    ''' kind found, because one message is enough. It returns True when any of them exists, which
    ''' blocks both Generate and Delete.
    ''' </summary>
    Private Function IsRankGeneratedSave(Optional ByVal isDelete As Integer = 0) As Boolean
        If IsAssessmentRankSave() Then
            If isDelete = 0 Then
                uMsgE("Can't Generate; Assessment Rank is already Generated")
            ElseIf isDelete = 1 Then
                uMsgE("Can't Delete; Assessment Rank is already Generated")
            End If
            Return True
        ElseIf IsPeriodicRankSave() Then
            If isDelete = 0 Then
                uMsgE("Can't Generate; Periodic Assessment Rank is already Generated")
            ElseIf isDelete = 1 Then
                uMsgE("Can't Delete; Periodic Assessment Rank is already Generated")
            End If
            Return True
        ElseIf IsTermRankSave() Then
            If isDelete = 0 Then
                uMsgE("Can't Generate; Term Rank is already Generated")
            ElseIf isDelete = 1 Then
                uMsgE("Can't Delete; Term Rank is already Generated")
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True when a trial rank list for this course and term has at least one detail row whose
    ''' subject belongs to part 1.
    ''' </summary>
    Private Function IsAssessmentRankSave() As Boolean
        Dim strSQL As String
        Dim dt As New DataTable

        strSQL = "SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId" & vbCrLf & _
            "                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId" & vbCrLf & _
            "                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & CboCourse.SelectedValue & ")  AND ((USACoursePart.PartId)=1))"

        dt = getDataTable(strSQL, conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The same test as IsAssessmentRankSave, run against the periodic rank list tables.
    ''' </summary>
    Private Function IsPeriodicRankSave() As Boolean
        Dim strSQL As String
        Dim dt As New DataTable
        strSQL = "SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId" & vbCrLf & _
            "                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf & _
            "                        WHERE (((USAPeriodicRankList.CourseId)=" & CboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"

        dt = getDataTable(strSQL, conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The same test again, run against the term rank list tables.
    ''' </summary>
    Private Function IsTermRankSave() As Boolean
        Dim strSQL As String
        Dim dt As New DataTable
        strSQL = "SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId" & vbCrLf & _
            "                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId" & vbCrLf & _
            "                        WHERE (((USATermRankList.CourseId)=" & CboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"

        dt = getDataTable(strSQL, conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

    ''' <summary>
    ''' Returns one row for each final setting and trial in it, for the chosen term, course, part
    ''' and subjects. Each row carries the rule columns (AvgBestSum, IsDirectSum, AvgBestCount,
    ''' SumBestCount), the trial's MaxMark, the assessment's Weightage, AssessmentType and
    ''' ConsiderPromotion. The function has no As clause, so it returns Object, which the caller
    ''' assigns to a DataTable.
    ''' </summary>
    Private Function getFinalSettingsAssessmentTrials(ByVal tranObj As OleDbTransaction, subjectIds As String)

        Dim strSQL As String
        strSQL = " SELECT USACourseFinalSetting.FinalSettingId, USACourseFinalSetting.AvgBestSum,USACourseFinalSetting.IsDirectSum, " & _
              "USACourseFinalSetting.CourseSubjectAssessmentId, USACourseFinalSetting.AvgBestCount, USACourseFinalSetting.SumBestCount, " & _
              "USACourseFinalSetting.TermId,  USACourseFinalSettingDet.TrialId, USACourseSubjectTrial.MaxMark, USACourseSubjectAssessment.Weightage, " & _
              "USACourseSubjectAssessment.AssessmentId, USACourseSubjectAssessment.CourseSubjectId, USACoursePart.CourseId, USACoursePart.PartId, " & _
              " USACourseFinalSettingDet.FinalSettingDetId, USAAssessmentMaster.AssessmentType,ConsiderPromotion " & _
              " From USAAssessmentMaster INNER Join (((USACoursePart INNER Join USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
              "INNER Join USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER Join  " & _
              "(USACourseFinalSetting INNER Join (USACourseFinalSettingDet INNER Join USACourseSubjectTrial On USACourseFinalSettingDet.TrialId = USACourseSubjectTrial.TrialId) " & _
              "ON (USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) And (USACourseFinalSetting.CourseSubjectAssessmentId " & _
              "= USACourseSubjectTrial.CourseSubjectAssessmentId) And (USACourseFinalSetting.TermId = USACourseSubjectTrial.TermId)) ON " & _
              "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON " & _
              "USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId  " & _
              "Where(((USACourseFinalSetting.TermId) =" & cboTerm.SelectedValue & ") And ((USACoursePart.CourseId) =" & CboCourse.SelectedValue & _
              ") And ((USACoursePart.PartId) =" & gcnstPart1Id & ") And ((USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & ")))"
        dt = getDataTable(strSQL, conSchool, tranObj)
        Return dt
    End Function

    ''' <summary>
    ''' Starts from every student in the course and LEFT JOINs that student's mark entries for the
    ''' given subject, assessments, trials and term. A student with no entries therefore gets
    ''' exactly one row with a null TrialEntryId and null marks, which is the case
    ''' GenerateConvertedMarks checks for; a student with entries gets one row per entry.
    ''' </summary>
    Private Function getTrialMarkDetails(ByVal tranObj As OleDbTransaction, assessIds As String, trialIds As String, ByVal courseSubjectId As Long) As DataTable
        Dim strSQL As String
        strSQL = "Select Q1.AdmissionNo, Q2.AssessmentId,Q2.CourseSubjectTrialId,Q2.TrialEntryId,Q2.Mark,Q2.Attendance,Q2.MaxMark "
        strSQL = strSQL & "FROM (Select AdmissionNo  FROM Students WHERE CourseID =" & CboCourse.SelectedValue & ") Q1 LEFT JOIN "
        strSQL = strSQL & " (Select USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.CourseSubjectTrialId, USATrialMarkEntry.TrialEntryId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.Attendance,MaxMark "
        strSQL = strSQL & " FROM ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN "
        strSQL = strSQL & " USATrialMarkEntry On USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId "
        strSQL = strSQL & " WHERE((USACourseSubjectAssessment.CourseSubjectId=" & courseSubjectId & ") And (USACourseSubjectAssessment.AssessmentId In (" & assessIds & "))"
        strSQL = strSQL & " And (USATrialMarkEntry.TermId=" & cboTerm.SelectedValue & ") And (USACourseSubjectTrial.TrialId In (" & trialIds & ")))) Q2 On Q1.AdmissionNo= Q2.AdmissionNo "
        dt = getDataTable(strSQL, conSchool, tranObj)
        Return dt
    End Function

    ''' <summary>
    ''' Returns the student's existing FinalId for the subject, or -1 when there is none. The caller
    ''' uses this to choose between inserting a new overall row and reusing the existing one.
    ''' </summary>
    Private Function isExistInFinalAssessment(ByVal tranObj As OleDbTransaction, ByVal courseSubjectId As Long, ByVal admissionNo As Long) As Long
        Dim strSQL As String
        strSQL = "Select FinalId FROM USACourseFinalOverAll WHERE CourseSubjectId=" & courseSubjectId & " And AdmissionNo =" & admissionNo
        dt = getDataTable(strSQL, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            Return CLng(dt.Rows(0).Item("FinalId"))
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Applies the checked rounding mode. The result comes back as text, and callers convert it
    ''' back to Decimal when they assign it.
    ''' </summary>
    Private Function roundOption(ByVal marks As Decimal) As String
        If rbRoundZero.Checked Then
            Return ourRound(marks)
        ElseIf rbRoundOne.Checked Then
            Return getOneDecimals(marks)
        Else
            Return getTwoDecimals(marks)
        End If
    End Function

    ''' <summary>
    ''' Looks for assessment rows of the same student and subject under any term other than the
    ''' selected one. It returns True when the query finds nothing, meaning no other term uses the
    ''' overall row, so the caller deletes that row only in that case.
    ''' </summary>
    Private Function existAnotherTermEntry(ByVal courseSubjectId As Long, ByVal admissionNo As Long, ByVal tranObj As OleDbTransaction) As Boolean
        Dim strSQL As String
        strSQL = "SELECT DISTINCT 1 FROM (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN " & _
            " USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId " & _
            " WHERE (((USACourseFinalOverAll.CourseSubjectId)=" & courseSubjectId & ") AND ((USACourseFinalOverAll.AdmissionNo)=" & admissionNo & ") AND ((USACourseFinalTerm.TermId)<>" & cboTerm.SelectedValue & "))"
        cmd = New OleDbCommand(strSQL, conSchool, tranObj)
        ' ExecuteScalar gives Nothing when the query returns no row at all.
        If cmd.ExecuteScalar Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds a common denominator for the trials' maximum marks so their marks can be compared on
    ''' one scale. For MaxMarks 20 and 25 the result is Lcm(Lcm(1,20),25) = Lcm(20,25) = 100.
    ''' </summary>
    Private Function calculateLcm(ByVal dtTrial As DataTable) As Integer
        Dim lcmRes As Integer = 1
        For r As Integer = 0 To dtTrial.Rows.Count - 1
            lcmRes = Lcm(lcmRes, CInt(dtTrial.Rows(r).Item("MaxMark")))
        Next
        Return lcmRes
    End Function

    ''' <summary>
    ''' Euclid's method on absolute values. Both branches put the smaller value in remX, so the
    ''' first pass only swaps them. For Gcd(20,25): t=20 swaps to (25,20), t=5 gives (20,5), then
    ''' t=0 and the result is 5.
    ''' </summary>
    Function Gcd(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim remX As Integer
        Dim remY As Integer
        If (x < y) Then
            remX = Math.Abs(x)
            remY = Math.Abs(y)
        Else
            remY = Math.Abs(x)
            remX = Math.Abs(y)
        End If
        Do
            Dim t As Integer = remX Mod remY
            If (t = 0) Then
                Exit Do
            End If
            remX = remY
            remY = t
        Loop
        Gcd = remY
    End Function

    ''' <summary>
    ''' Computes x*y divided by their gcd, for example 20*25/5 = 100.
    ''' </summary>
    Function Lcm(ByVal x As Integer, ByVal y As Integer) As Integer
        Lcm = ((x * y) / Gcd(x, y))
    End Function
    ''' <summary>
    ''' The number of students in the course. It is used only to size the progress bar.
    ''' </summary>
    Private Function getStudentCount(ByVal tranObj As OleDbTransaction) As Integer
        Dim strSQL As String
        strSQL = "Select COUNT(*) FROM Students WHERE CourseID =" & CboCourse.SelectedValue
        cmd = New OleDbCommand(strSQL, conSchool, tranObj)
        Return CInt(cmd.ExecuteScalar())
    End Function

    ''' <summary>
    ''' For each selected subject, takes its final settings and every student's trial marks and
    ''' writes three levels of rows. For each assessment it stores a weighted mark, grade and
    ''' attendance. For each student and term it stores internal, terminal and overall totals with
    ''' grades and a promotion grade, and it creates the overall row if that is missing. Any
    ''' existing rows for this term are deleted first, so generating the same term again replaces
    ''' the earlier results.
    ''' </summary>
    Private Sub GenerateConvertedMarks(ByVal tranObj As OleDbTransaction)
        flagGenerate = 0

        lblpbPercent.Text = "0%"
        Dim strSQL As String = String.Empty
        Dim subjectIds As String = String.Empty
        Dim trialIds As String = String.Empty
        Dim assessIds As String = String.Empty
        Dim subjectIdAL As New ArrayList
        Dim totalTrialMarkAL As New ArrayList
        Dim totalTrialMaxMarkAL As New ArrayList
        Dim dtSubject As New DataTable
        Dim dtAssessment As New DataTable
        Dim dtTrial As New DataTable
        Dim dtAdmno As New DataTable
        Dim dtAssessmentTrials As New DataTable
        Dim drAssess() As DataRow
        Dim dtAdmnoAssessment As New DataTable
        Dim dtGrade As New DataTable
        Dim finalId As Long
        Dim finalTermId As Long
        Dim hs As New Hashtable
        Dim totTrialWtage As Decimal
        Dim totTrialmark As Decimal
        Dim avgTrialMark As Decimal
        Dim totAssessmentMark As Decimal
        Dim term1Mark As Decimal
        Dim term1MaxMark As Decimal
        Dim term2Mark As Decimal
        Dim term2MaxMark As Decimal
        Dim totMark As Decimal
        Dim totMaxMark As Decimal
        Dim temp As Integer
        Dim convertedTrialMark As Decimal
        Dim assessmentGradeId As Decimal
        Dim percentage As Decimal
        Dim AssessmentPercentage As Decimal
        Dim cnt As Integer
        Dim cntAdmAssessmentDet As Integer
        Dim cntAssessmentTrial As Integer
        Dim cntAssess As Integer
        Dim trialcount As Integer
        Dim totalTrialMark As Decimal
        Dim totalTrialMaxMark As Integer
        Dim motlcm As Decimal
        Dim arg As Integer
        Dim sumArg As Integer
        Dim flag As Boolean
        Dim internalMark, terminalMark, termmark As Decimal
        Dim internalMaxMark, terminalMaxMark, termMaxMark As Decimal
        Dim internalMarkInPer, terminalMarkInPer, termMarkInPer As Decimal
        Dim internalPromotion, terminalPromotion, termPromotion As Decimal
        Dim promotionGradeId As Decimal
        Dim minMinPerCent As Integer
        Dim cntTermAssessment As Integer = 0
        Dim subjectIdsDt As DataTable
        Dim oneTrialSubjectIds, remSubjectIds As String
        Dim trialIdDt, assessIdDT As DataTable
        Dim trialIdAL, assessIdAL As ArrayList
        Dim dtFilteredTrialMarkDetail As New DataTable
        Dim dtFilteredTerm1TrialMgr1kDetail As New DataTable
        Dim dt As DataTable
        Dim chMgr1k As Hashtable
        Dim itemId As Long
        Dim itemTermId As Long

        ' With -9999 selected, every real subject in the combo is processed; otherwise only the
        ' chosen one. The same ids go into both a list for looping and a comma string for the
        ' settings query.
        If cboSubject.SelectedValue = -9999L Then
            For c As Integer = 0 To cboSubject.Items.Count - 1
                If cboSubject.Items(c)(0) <> -9999L Then
                    subjectIdAL.Add(cboSubject.Items(c)(0))
                    subjectIds = subjectIds & cboSubject.Items(c)(0) & ","
                End If
            Next
            subjectIds = subjectIds.TrimEnd(CChar(","))

        Else
            subjectIds = cboSubject.SelectedValue
            subjectIdAL.Add(cboSubject.SelectedValue)
        End If

        dtAssessmentTrials = getFinalSettingsAssessmentTrials(tranObj, subjectIds)
        ' The progress total: students × setting-trial rows, for example 40 × 5 = 200 steps.
        cnt = getStudentCount(tranObj) * dtAssessmentTrials.Rows.Count

        For sa As Integer = 0 To subjectIdAL.Count - 1
            trialIds = String.Empty
            assessIds = String.Empty
            ' The setting rows for this subject. CopyToDataTable throws when there are no rows,
            ' which is why the count is checked first.
            drAssess = dtAssessmentTrials.Select("CourseSubjectId=" & subjectIdAL(sa))

            If drAssess.Count > 0 Then
                dtSubject = drAssess.CopyToDataTable()
            Else
                ' Clearing the table left from the previous subject makes the check below skip a
                ' subject that has no settings.
                dtSubject.Rows.Clear()
            End If

            If dtSubject.Rows.Count > 0 Then
                ' The distinct assessment ids and trial ids become the IN lists for the mark
                ' query, so only marks for configured trials are fetched.
                dtAssessment = dtSubject.DefaultView.ToTable(True, "AssessmentId")
                For a As Integer = 0 To dtAssessment.Rows.Count - 1
                    assessIds = assessIds & dtAssessment.Rows(a).Item("AssessmentId") & ","
                Next
                assessIds = assessIds.TrimEnd(CChar(","))

                dtTrial = dtSubject.DefaultView.ToTable(True, "TrialId")
                For t As Integer = 0 To dtTrial.Rows.Count - 1
                    trialIds = trialIds & dtTrial.Rows(t).Item("TrialId") & ","
                Next
                trialIds = trialIds.TrimEnd(CChar(","))

                dtAdmno = getTrialMarkDetails(tranObj, assessIds, trialIds, subjectIdAL(sa))

                If dtAdmno.Rows.Count > 0 Then

                    ' One entry per student, because the mark table can hold several rows per
                    ' student, one for each trial entry.
                    dtAdmnoAssessment = dtAdmno.DefaultView.ToTable(True, "AdmissionNo")

                    For b As Integer = 0 To dtAdmnoAssessment.Rows.Count - 1
                        ' The internal and terminal accumulators start again for each student,
                        ' since they add up across that student's assessments only.
                        totTrialWtage = 0
                        term1MaxMark = 0
                        term2Mark = 0
                        term2MaxMark = 0

                        ' This is looked up before the mark test, because both branches below need
                        ' to know whether an overall row already exists.
                        itemId = isExistInFinalAssessment(tranObj, subjectIdAL(sa), dtAdmnoAssessment.Rows(b).Item("AdmissionNo"))
                        drAssess = dtAdmno.Select("AdmissionNo=" & dtAdmnoAssessment.Rows(b).Item("AdmissionNo"))

                        ' A single row with a null TrialEntryId means the student has no marks for
                        ' any trial of this subject. Any rows already stored for this term are
                        ' removed instead of written; the overall row goes only if no other term
                        ' still uses it, and the student still counts as one progress step.
                        If drAssess.Count = 1 AndAlso IsDBNull(drAssess(0).Item("TrialEntryId")) Then
                            If itemId <> -1 Then
                                strSQL = "Select FinalTermId FROM USACourseFinalTerm WHERE FinalId=" & itemId & " And TermId =" & cboTerm.SelectedValue
                                cmd = New OleDbCommand(strSQL, conSchool, tranObj)
                                If Not cmd.ExecuteScalar Is Nothing Then
                                    itemTermId = CLng(cmd.ExecuteScalar)
                                    deleteRecords("USACourseFinalAssessment", "FinalTermId=" & itemTermId, conSchool, tranObj)
                                    deleteRecords("USACourseFinalTerm", "FinalTermId=" & itemTermId, conSchool, tranObj)
                                End If
                                If existAnotherTermEntry(subjectIdAL(sa), dtAdmnoAssessment.Rows(b).Item("AdmissionNo"), tranObj) Then
                                    deleteRecords("USACourseFinalOverAll", "FinalId=" & itemId, conSchool, tranObj)
                                End If
                            End If
                            cntTermAssessment = cntTermAssessment + 1
                        Else
                            ' With no overall row yet, a new one is created; otherwise it is
                            ' reused after the rows already stored for this term are deleted,
                            ' assessments before their term row.
                            If itemId = -1 Then
                                hs = New Hashtable
                                finalId = getNewId("FinalId", "USACourseFinalOverAll", conSchool, tranObj)
                                hs.Add("FinalId", finalId)
                                hs.Add("CourseSubjectId", subjectIdAL(sa))
                                hs.Add("AdmissionNo", dtAdmnoAssessment.Rows(b).Item("AdmissionNo"))
                                saveRecords("USACourseFinalOverAll", hs, "", conSchool, tranObj)
                            Else
                                strSQL = "Select FinalTermId FROM USACourseFinalTerm WHERE FinalId=" & itemId & " And TermId =" & cboTerm.SelectedValue
                                cmd = New OleDbCommand(strSQL, conSchool, tranObj)
                                If Not cmd.ExecuteScalar Is Nothing Then
                                    itemTermId = CLng(cmd.ExecuteScalar)
                                    deleteRecords("USACourseFinalAssessment", "FinalTermId=" & itemTermId, conSchool, tranObj)
                                    deleteRecords("USACourseFinalTerm", "FinalTermId=" & itemTermId, conSchool, tranObj)
                                End If
                                finalId = itemId
                            End If

                            ' The term row is written with only its keys here. Its totals and
                            ' grades are filled in by the later saveRecords call once every
                            ' assessment has been added up.
                            finalTermId = getNewId("FinalTermId", "USACourseFinalTerm", conSchool, tranObj)
                            hs = New Hashtable
                            hs.Add("FinalTermId", finalTermId)
                            hs.Add("FinalId", finalId)
                            hs.Add("TermId", cboTerm.SelectedValue)
                            saveRecords("USACourseFinalTerm", hs, "", conSchool, tranObj)

                            ' Each configured assessment of the subject is handled separately,
                            ' using its own setting rows and the student's own mark rows.
                            For a As Integer = 0 To dtAssessment.Rows.Count - 1
                                ' The setting rows for this assessment, one for each trial it
                                ' includes. Row 0 supplies the rule columns and the Weightage.
                                drAssess = dtSubject.Select("AssessmentId=" & dtAssessment.Rows(a)("AssessmentId"))

                                If drAssess.Count = 0 Then
                                    dtFilteredTrialMarkDetail.Rows.Clear()
                                Else
                                    dtFilteredTrialMarkDetail = drAssess.CopyToDataTable()
                                End If

                                If dtFilteredTrialMarkDetail.Rows.Count > 0 Then
                                    ' This student's mark rows for this assessment. A copy is made
                                    ' only when rows exist, for the same CopyToDataTable reason as
                                    ' above.
                                    drAssess = dtAdmno.Select("AssessmentId=" & dtAssessment.Rows(a)("AssessmentId") & " And AdmissionNo=" & dtAdmnoAssessment.Rows(b)("AdmissionNo"))

                                    If drAssess.Count = 0 Then
                                        dtFilteredTerm1TrialMgr1kDetail.Rows.Clear()
                                    Else
                                        dtFilteredTerm1TrialMgr1kDetail = drAssess.CopyToDataTable()
                                    End If

                                    totAssessmentMark = 0

                                    If dtFilteredTerm1TrialMgr1kDetail.Rows.Count > 0 Then

                                        ' Marks the run as having produced data, so the success
                                        ' message is shown.
                                        flagGenerate = 1

                                        dtTrial = dtFilteredTerm1TrialMgr1kDetail.DefaultView.ToTable(False, "MaxMark")

                                        ' Unless marks are summed directly (IsDirectSum "N"), each
                                        ' mark is scaled to the common denominator first. With
                                        ' MaxMarks 20 and 25 the lcm is 100, so 15/20 becomes 75
                                        ' and 20/25 becomes 80; a missing mark counts as 0.
                                        If dtFilteredTrialMarkDetail.Rows(0).Item("IsDirectSum") = "N" Then
                                            motlcm = calculateLcm(dtTrial)
                                            totalTrialMarkAL.Clear()
                                            ' flag starts True, which means absent, and turns
                                            ' False at the first non-null mark. It decides whether
                                            ' the attendance stored is 'A' or 'P'.
                                            flag = True

                                            For tm As Integer = 0 To dtFilteredTerm1TrialMgr1kDetail.Rows.Count - 1

                                                If Not IsDBNull(dtFilteredTerm1TrialMgr1kDetail.Rows(tm).Item("Mark")) Then
                                                    flag = False
                                                    totalTrialMark = (dtFilteredTerm1TrialMgr1kDetail.Rows(tm).Item("Mark") / dtFilteredTerm1TrialMgr1kDetail.Rows(tm).Item("MaxMark")) * motlcm
                                                Else
                                                    totalTrialMark = 0
                                                End If
                                                totalTrialMarkAL.Add(totalTrialMark)
                                            Next
                                        Else
                                            ' With direct summing only attendance is worked out
                                            ' here. The branches below add the raw marks
                                            ' themselves, and totalTrialMarkAL is not rebuilt.
                                            flag = True
                                            For tm As Integer = 0 To dtFilteredTerm1TrialMgr1kDetail.Rows.Count - 1
                                                If Not IsDBNull(dtFilteredTerm1TrialMgr1kDetail.Rows(tm).Item("Mark")) Then
                                                    flag = False
                                                End If
                                            Next
                                        End If

                                        totalTrialMark = 0
                                        cntAssess = 0

                                        ' The first rule that applies wins: AvgBestCount, then
                                        ' SumBestCount, then a null AvgBestSum, then AvgBestSum
                                        ' "B", "A" or "S". Sorting and reversing puts the scaled
                                        ' marks in descending order so the first N are the best N.
                                        If Not IsDBNull(dtFilteredTrialMarkDetail.Rows(0).Item("AvgBestCount")) Then
                                            totalTrialMarkAL.Sort()
                                            totalTrialMarkAL.Reverse()

                                            ' The count is capped at the number of trials
                                            ' available. With AvgBestCount 3 and two trials,
                                            ' cntAssess is 2.
                                            If totalTrialMarkAL.Count < Val(dtFilteredTrialMarkDetail.Rows(0).Item("AvgBestCount")) Then
                                                cntAssess = totalTrialMarkAL.Count
                                            Else
                                                cntAssess = Val(dtFilteredTrialMarkDetail.Rows(0).Item("AvgBestCount"))
                                            End If

                                            For a1 As Integer = 0 To cntAssess - 1
                                                totalTrialMark = totalTrialMark + totalTrialMarkAL.Item(a1)
                                            Next

                                            ' The best marks are averaged over the configured
                                            ' count, even when fewer trials exist. With best-1 of
                                            ' [80,75], lcm 100 and weightage 10, the mark is
                                            ' (80/1)/100×10 = 8.
                                            totAssessmentMark = ((CDec(totalTrialMark / Val(dtFilteredTrialMarkDetail.Rows(0).Item("AvgBestCount"))) / motlcm) * dtFilteredTrialMarkDetail.Rows(0).Item("Weightage"))

                                            totAssessmentMark = roundOption(totAssessmentMark)
                                        ElseIf Not IsDBNull(dtFilteredTrialMarkDetail.Rows(0).Item("SumBestCount")) Then
                                            totalTrialMarkAL.Sort()
                                            totalTrialMarkAL.Reverse()

                                            If totalTrialMarkAL.Count < Val(dtFilteredTrialMarkDetail.Rows(0).Item("SumBestCount")) Then
                                                cntAssess = totalTrialMarkAL.Count
                                            Else
                                                cntAssess = Val(dtFilteredTrialMarkDetail.Rows(0).Item("SumBestCount"))
                                            End If

                                            For a1 As Integer = 0 To cntAssess - 1
                                                totalTrialMark = totalTrialMark + totalTrialMarkAL.Item(a1)
                                            Next

                                            ' With SumBestCount 2 the best two scaled marks are
                                            ' summed and divided by lcm×2. For [80,75] with
                                            ' weightage 10 this gives 155/200×10 = 7.75.
                                            totAssessmentMark = (totalTrialMark / (motlcm * Val(dtFilteredTrialMarkDetail.Rows(0).Item("SumBestCount"))) * dtFilteredTrialMarkDetail.Rows(0).Item("Weightage"))

                                            totAssessmentMark = roundOption(totAssessmentMark)
                                        ElseIf IsDBNull(dtFilteredTrialMarkDetail.Rows(0).Item("AvgBestSum")) Then
                                            ' When no rule is set, the first scaled mark is
                                            ' divided by the first trial's raw MaxMark. With one
                                            ' trial the lcm equals that MaxMark, so 15/20 with
                                            ' weightage 10 gives 7.5.
                                            totalTrialMark = totalTrialMarkAL.Item(0)
                                            totAssessmentMark = (totalTrialMark / dtFilteredTerm1TrialMgr1kDetail.Rows(0).Item("MaxMark")) * dtFilteredTrialMarkDetail.Rows(0).Item("Weightage")
                                            totAssessmentMark = roundOption(totAssessmentMark)
                                        ElseIf dtFilteredTrialMarkDetail.Rows(0).Item("AvgBestSum") = "B" Then

                                            ' "B" keeps the highest scaled mark: for [80,75] that
                                            ' is 80, and 80/100×10 = 8.
                                            For i As Integer = 0 To totalTrialMarkAL.Count - 1

                                                If totalTrialMark < totalTrialMarkAL.Item(i) Then
                                                    totalTrialMark = totalTrialMarkAL.Item(i)
                                                End If

                                            Next

                                            totAssessmentMark = (totalTrialMark / motlcm) * dtFilteredTrialMarkDetail.Rows(0).Item("Weightage")
                                            totAssessmentMark = roundOption(totAssessmentMark)

                                        ElseIf dtFilteredTrialMarkDetail.Rows(0).Item("AvgBestSum") = "A" Then
                                            If dtFilteredTrialMarkDetail.Rows(0).Item("IsDirectSum") = "N" Then
                                                For i As Integer = 0 To totalTrialMarkAL.Count - 1
                                                    totalTrialMark = totalTrialMark + totalTrialMarkAL.Item(i)
                                                Next
                                                ' "A" with scaling averages over the number of
                                                ' setting rows for the assessment. For [80,75] over
                                                ' two rows this gives 77.5/100×10 = 7.75.
                                                totAssessmentMark = ((totalTrialMark / dtFilteredTrialMarkDetail.Rows.Count) / motlcm) * dtFilteredTrialMarkDetail.Rows(0).Item("Weightage")
                                                totAssessmentMark = roundOption(totAssessmentMark)
                                            Else
                                                totalTrialMaxMark = 0

                                                For i As Integer = 0 To dtFilteredTerm1TrialMgr1kDetail.Rows.Count - 1
                                                    If Not IsDBNull(dtFilteredTerm1TrialMgr1kDetail.Rows(i).Item("Mark")) Then
                                                        totalTrialMark = totalTrialMark + (dtFilteredTerm1TrialMgr1kDetail.Rows(i).Item("Mark"))
                                                    End If
                                                    totalTrialMaxMark = totalTrialMaxMark + dtFilteredTerm1TrialMgr1kDetail.Rows(i).Item("MaxMark")
                                                Next
                                                ' "A" with direct summing: the row count cancels, so
                                                ' the result is total raw marks / total maximum
                                                ' marks × weightage. For 15/20 and 20/25 that is
                                                ' 35/45×10 ≈ 7.78 before rounding.
                                                totAssessmentMark = ((totalTrialMark / dtFilteredTrialMarkDetail.Rows.Count) / (totalTrialMaxMark / dtFilteredTrialMarkDetail.Rows.Count)) * dtFilteredTrialMarkDetail.Rows(0).Item("Weightage")
                                                totAssessmentMark = roundOption(totAssessmentMark)
                                            End If

                                        ElseIf dtFilteredTrialMarkDetail.Rows(0).Item("AvgBestSum") = "S" Then
                                            If dtFilteredTrialMarkDetail.Rows(0).Item("IsDirectSum") = "N" Then
                                                For i As Integer = 0 To totalTrialMarkAL.Count - 1
                                                    totalTrialMark = totalTrialMark + totalTrialMarkAL.Item(i)
                                                Next

                                                ' "S" with scaling: the sum is divided by lcm ×
                                                ' number of rows. For [80,75] this gives 155/200×10
                                                ' = 7.75.
                                                totAssessmentMark = (totalTrialMark / (motlcm * dtFilteredTrialMarkDetail.Rows.Count)) * dtFilteredTrialMarkDetail.Rows(0).Item("Weightage")
                                                totAssessmentMark = roundOption(totAssessmentMark)
                                            Else
                                                totalTrialMaxMark = 0

                                                For i As Integer = 0 To dtFilteredTerm1TrialMgr1kDetail.Rows.Count - 1
                                                    If Not IsDBNull(dtFilteredTerm1TrialMgr1kDetail.Rows(i).Item("Mark")) Then
                                                        totalTrialMark = totalTrialMark + (dtFilteredTerm1TrialMgr1kDetail.Rows(i).Item("Mark"))
                                                    End If
                                                    totalTrialMaxMark = totalTrialMaxMark + dtFilteredTerm1TrialMgr1kDetail.Rows(i).Item("MaxMark")
                                                Next

                                                ' "S" with direct summing: raw total over maximum
                                                ' total, so 35/45×10 ≈ 7.78 before rounding.
                                                totAssessmentMark = (totalTrialMark / totalTrialMaxMark) * dtFilteredTrialMarkDetail.Rows(0).Item("Weightage")
                                                totAssessmentMark = roundOption(totAssessmentMark)
                                            End If

                                        End If

                                        ' The rounded weighted mark is turned back into a
                                        ' percentage and matched to a grade band: 8 out of a
                                        ' weightage of 10 is 80%, which falls in the band with
                                        ' MinPercentage ≤ 80 ≤ MaxPercentage.
                                        percentage = (totAssessmentMark / dtFilteredTrialMarkDetail.Rows(0).Item("Weightage")) * 100
                                        percentage = ourRound(percentage)
                                        dtGrade = getGrade(tranObj)
                                        drAssess = dtGrade.Select("MinPercentage<=" & percentage & " And MaxPercentage>=" & percentage)
                                        ' When no band contains the percentage, assessmentGradeId
                                        ' is not reassigned here.
                                        If drAssess.Length > 0 Then assessmentGradeId = drAssess(0).Item("GradeId")

                                        hs = New Hashtable

                                        hs.Add("FinalAssessmentId", getNewId("FinalAssessmentId", "USACourseFinalAssessment", conSchool, tranObj))
                                        hs.Add("FinalTermId", finalTermId)
                                        hs.Add("AssessmentId", dtAssessment.Rows(a)("AssessmentId"))
                                        hs.Add("Mark", totAssessmentMark)

                                        ' The stored maximum for an assessment is its weightage,
                                        ' because the mark has already been scaled to it.
                                        hs.Add("MaxMark", dtFilteredTrialMarkDetail.Rows(0).Item("Weightage"))
                                        hs.Add("AssessmentGradeId", assessmentGradeId)

                                        ' Attendance is stored as 'A' when every trial mark was
                                        ' null and as 'P' otherwise.
                                        If flag = True Then
                                            hs.Add("Attendance", "'A'")
                                        Else
                                            hs.Add("Attendance", "'P'")
                                        End If

                                        saveRecords("USACourseFinalAssessment", hs, "", conSchool, tranObj)
                                        cntTermAssessment = cntTermAssessment + 1
                                    Else
                                        ' The student has no mark rows for this assessment, so a
                                        ' row is still written but with null mark, grade and
                                        ' attendance. totAssessmentMark is zeroed, so the totals
                                        ' below add nothing to the mark but still add the
                                        ' weightage to the maximum.
                                        totAssessmentMark = 0
                                        hs = New Hashtable

                                        hs.Add("FinalAssessmentId", getNewId("FinalAssessmentId", "USACourseFinalAssessment", conSchool, tranObj))
                                        hs.Add("FinalTermId", finalTermId)
                                        hs.Add("AssessmentId", dtAssessment.Rows(a)("AssessmentId"))
                                        hs.Add("Mark", DBNull.Value)

                                        hs.Add("MaxMark", dtFilteredTrialMarkDetail.Rows(0).Item("Weightage"))
                                        hs.Add("AssessmentGradeId", DBNull.Value)

                                        If flag = True Then
                                            hs.Add("Attendance", DBNull.Value)
                                        Else
                                            hs.Add("Attendance", DBNull.Value)
                                        End If

                                        saveRecords("USACourseFinalAssessment", hs, "", conSchool, tranObj)
                                    End If

                                    ' Only assessments with ConsiderPromotion "Y" count toward the
                                    ' totals: type "I" goes into the internal totals and type "E"
                                    ' into the terminal totals. Other types are stored but not
                                    ' added.
                                    If dtFilteredTrialMarkDetail.Rows(0).Item("AssessmentType") = "I" And dtFilteredTrialMarkDetail.Rows(0).Item("ConsiderPromotion") = "Y" Then
                                        totTrialWtage = totTrialWtage + totAssessmentMark
                                        term1MaxMark = term1MaxMark + dtFilteredTrialMarkDetail.Rows(0).Item("Weightage")
                                    ElseIf dtFilteredTrialMarkDetail.Rows(0).Item("AssessmentType") = "E" And dtFilteredTrialMarkDetail.Rows(0).Item("ConsiderPromotion") = "Y" Then
                                        term2Mark = term2Mark + totAssessmentMark
                                        term2MaxMark = term2MaxMark + dtFilteredTrialMarkDetail.Rows(0).Item("Weightage")
                                    End If
                                End If

                            Next

                            ' The grade bands are fetched again so the term-level percentages can
                            ' be graded.
                            dtGrade = getGrade(tranObj)
                            hs = New Hashtable

                            ' A Decimal compared with Nothing is compared with 0, so this branch
                            ' runs only when some internal weightage was counted.
                            If term1MaxMark <> Nothing Then
                                hs.Add("InternalMark", totTrialWtage)
                                hs.Add("InternalMaxMark", term1MaxMark)
                                ' For example, an internal mark of 8 out of 10 gives 80%, which is
                                ' then matched to a grade band the same way as an assessment.
                                internalMarkInPer = ourRound(totTrialWtage / term1MaxMark * 100)
                                hs.Add("InternalMarkInPer", internalMarkInPer)
                                drAssess = dtGrade.Select("MinPercentage<=" & internalMarkInPer & " AND MaxPercentage>=" & internalMarkInPer)
                                hs.Add("InternalGradeId", drAssess(0).Item("GradeId"))
                            Else
                                hs.Add("InternalMark", DBNull.Value)
                                hs.Add("InternalMaxMark", DBNull.Value)
                                hs.Add("InternalMarkInPer", DBNull.Value)
                                hs.Add("InternalGradeId", DBNull.Value)
                            End If

                            ' The terminal part follows the same pattern, for example 40 out of 50
                            ' gives 80%.
                            If term2MaxMark <> Nothing Then
                                hs.Add("TerminalMark", term2Mark)
                                hs.Add("TerminalMaxMark", term2MaxMark)
                                terminalMarkInPer = ourRound(term2Mark / term2MaxMark * 100)
                                hs.Add("TerminalMarkInPer", terminalMarkInPer)
                                drAssess = dtGrade.Select("MinPercentage<=" & terminalMarkInPer & " AND MaxPercentage>=" & terminalMarkInPer)
                                hs.Add("TerminalGradeId", drAssess(0).Item("GradeId"))
                            Else
                                hs.Add("TerminalMark", DBNull.Value)
                                hs.Add("TerminalMaxMark", DBNull.Value)
                                hs.Add("TerminalMarkInPer", DBNull.Value)
                                hs.Add("TerminalGradeId", DBNull.Value)
                            End If

                            ' The term total combines both parts when either one exists. With 8/10
                            ' and 40/50 it is 48/60 = 80%. This is the last grade lookup, so
                            ' drAssess now holds the term grade row.
                            If term1MaxMark <> Nothing Or term2MaxMark <> Nothing Then
                                termmark = totTrialWtage + term2Mark
                                hs.Add("TermMark", termmark)
                                termMaxMark = term1MaxMark + term2MaxMark
                                hs.Add("TermMaxMark", termMaxMark)
                                termMarkInPer = ourRound(termmark / termMaxMark * 100)
                                hs.Add("TermMarkInPer", termMarkInPer)
                                drAssess = dtGrade.Select("MinPercentage<=" & termMarkInPer & " AND MaxPercentage>=" & termMarkInPer)
                                hs.Add("TermGradeId", drAssess(0).Item("GradeId"))
                            Else
                                hs.Add("TermMark", DBNull.Value)
                                hs.Add("TermMaxMark", DBNull.Value)
                                hs.Add("TermMarkInPer", DBNull.Value)
                                hs.Add("TermGradeId", DBNull.Value)
                            End If

                            ' A promotion grade is set only when both parts exist. If both
                            ' percentages reach their minimums from the parameter store, the term
                            ' grade found above is used; otherwise the band with the lowest
                            ' MinPercentage is used.
                            If term1MaxMark <> Nothing And term2MaxMark <> Nothing Then
                                internalPromotion = getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing)
                                terminalPromotion = getParams("USA_TERMINAL_PROMOTION_MINPER", conReg, Nothing)
                                If internalMarkInPer >= internalPromotion And terminalMarkInPer >= terminalPromotion Then
                                    hs.Add("PromotionGradeId", drAssess(0).Item("GradeId"))
                                Else
                                    minMinPerCent = dtGrade.Compute("MIN(MinPercentage)", "")
                                    drAssess = dtGrade.Select("MinPercentage =" & minMinPerCent)
                                    hs.Add("PromotionGradeId", drAssess(0).Item("GradeId"))
                                End If
                            Else
                                hs.Add("PromotionGradeId", DBNull.Value)
                            End If

                            ' The term row inserted earlier is now filled in, by passing a
                            ' FinalTermId filter where the first call passed an empty one.
                            saveRecords("USACourseFinalTerm", hs, "FinalTermId=" & finalTermId, conSchool, tranObj)
                            ' Progress is reported against the total computed before the loop.
                            setProgressBar(cnt, cntTermAssessment)

                        End If

                    Next

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Converts completed steps into a whole percentage: 50 of 200 gives 25, shown on both the bar
    ''' and the label.
    ''' </summary>
    Private Sub setProgressBar(ByVal totCnt As Long, ByVal curTot As Long)
        Dim totPer As Decimal
        totPer = (curTot / totCnt) * 100
        totPer = ourRound(totPer)
        pbPeriodicalAssessment.Value = totPer
        lblpbPercent.Text = ourRound(totPer) & "%"
    End Sub

    ''' <summary>
    ''' Removes this term's generated rows for the selected subjects. Assessments are deleted first,
    ''' then their term rows, and finally overall rows that no other term still uses. When nothing
    ''' matches, it sets flagDelete to 1 and tells the user.
    ''' </summary>
    Private Sub deleteConvertMarks(ByVal tranObj As OleDbTransaction)
        Dim dt As New DataTable
        Dim dtTermAssessment As New DataTable
        Dim strSQL As String
        Dim subjectIds As String
        Dim strWhere As String
        Dim strFinalAssessmentIds As String
        Dim strFinalTermIds As String
        Dim strFinalIds As String
        flagDelete = 0
        subjectIds = String.Empty
        ' The subject filter is built the same way as in Generate: every real subject when -9999
        ' is selected, otherwise only the chosen CourseSubjectId.
        If cboSubject.SelectedValue = -9999L Then
            For c As Integer = 0 To cboSubject.Items.Count - 1
                If cboSubject.Items(c)(0) <> -9999L Then
                    subjectIds = subjectIds & cboSubject.Items(c)(0) & ","
                End If
            Next
            subjectIds = subjectIds.TrimEnd(CChar(","))
            strWhere = " WHERE CourseSubjectId IN (" & subjectIds & ")"
        Else
            strWhere = " WHERE CourseSubjectId=" & cboSubject.SelectedValue
        End If
        strSQL = "SELECT USACourseFinalOverAll.CourseSubjectId, USACourseFinalOverAll.FinalId, USACourseFinalTerm.FinalTermId, USACourseFinalTerm.TermId, USACourseFinalAssessment.FinalAssessmentId " & _
            " FROM (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId " & strWhere
        ' Reads rows for every term so the other-term check below can see which overall rows are
        ' still in use.
        dt = getDataTable(strSQL, conSchool, tranObj)
        Dim dtFinalAssessment As New DataTable
        Dim drTerm As DataRow()

        If dt.Rows.Count > 0 Then
            flagDelete = 0
            ' Only this term's rows are deleted; the other rows stay in dt for the FinalId check.
            drTerm = dt.Select("TermId=" & cboTerm.SelectedValue)
            If drTerm.Count > 0 Then
                flagDelete = 0
                dtTermAssessment = drTerm.CopyToDataTable()
                strFinalAssessmentIds = String.Empty
                For d As Integer = 0 To dtTermAssessment.Rows.Count - 1
                    strFinalAssessmentIds = strFinalAssessmentIds & dtTermAssessment.Rows(d)("FinalAssessmentId") & ","
                Next
                strFinalAssessmentIds = strFinalAssessmentIds.TrimEnd(CChar(","))
                ' Assessment rows go first, because they hang off the term rows deleted next.
                strSQL = "DELETE USACourseFinalAssessment.* From USACourseFinalAssessment Where ((USACourseFinalAssessment.FinalAssessmentId IN (" & strFinalAssessmentIds & ")))"
                cmd = New OleDbCommand(strSQL, conSchool, tranObj)
                cmd.ExecuteNonQuery()

                strFinalTermIds = String.Empty
                ' Several assessment rows share a FinalTermId, so the ids are made distinct before
                ' the term rows are deleted.
                dtFinalAssessment = dtTermAssessment.DefaultView.ToTable(True, "FinalTermId")
                For l As Integer = 0 To dtFinalAssessment.Rows.Count - 1
                    strFinalTermIds = strFinalTermIds & dtFinalAssessment.Rows(l)("FinalTermId") & ","
                Next
                strFinalTermIds = strFinalTermIds.TrimEnd(CChar(","))
                strSQL = " DELETE USACourseFinalTerm.* From USACourseFinalTerm Where ((USACourseFinalTerm.FinalTermId IN (" & strFinalTermIds & ")))"
                cmd = New OleDbCommand(strSQL, conSchool, tranObj)
                cmd.ExecuteNonQuery()

                strFinalIds = String.Empty
                dtFinalAssessment = dtTermAssessment.DefaultView.ToTable(True, "FinalId")
                For l As Integer = 0 To dtFinalAssessment.Rows.Count - 1
                    ' An overall row is kept when any other term still has rows under it. Only
                    ' FinalIds found with nothing but this term's rows are deleted.
                    drTerm = dt.Select("FinalId=" & dtFinalAssessment.Rows(l)("FinalId") & " AND TermId <>" & cboTerm.SelectedValue)
                    If drTerm.Count = 0 Then strFinalIds = strFinalIds & dtFinalAssessment.Rows(l)("FinalId") & ","
                Next
                ' When every FinalId is still used by another term the list is empty, so no
                ' overall delete is run.
                If Not String.IsNullOrEmpty(strFinalIds) Then
                    strFinalIds = strFinalIds.TrimEnd(CChar(","))
                    strSQL = "DELETE USACourseFinalOverAll.* From USACourseFinalOverAll Where ((USACourseFinalOverAll.FinalId IN (" & strFinalIds & ")))"
                    cmd = New OleDbCommand(strSQL, conSchool, tranObj)
                    cmd.ExecuteNonQuery()
                End If
            Else
                flagDelete = 1
                uMsgI("No data to delete")
            End If
        Else
            flagDelete = 1
            uMsgI("No data to delete")
        End If

    End Sub

    ''' <summary>
    ''' Finds course subjects whose final settings for this term mix assessments with
    ''' ConsiderPromotion "Y" and "N", meaning both counts are present and nonzero. It returns True
    ''' if any selected subject is among them, or any real subject when -9999 is selected.
    ''' </summary>
    Private Function checkConsiderPromotion() As Boolean

        Dim strSQL As String
        strSQL = "SELECT  USACourseSubject.CourseSubjectId,A.YCOUNT,B.NCOUNT " & _
                  "FROM (USACOURSESUBJECT LEFT JOIN (SELECT DISTINCT Count(USACourseSubjectAssessment.ConsiderPromotion) AS YCOUNT, " & _
                  "USACourseSubjectAssessment.ConsiderPromotion, USACourseSubjectAssessment.CourseSubjectId " & _
                  "FROM USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId " & _
                  "WHERE (((USACourseFinalSetting.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)=""Y"")) " & _
                  "GROUP BY USACourseSubjectAssessment.ConsiderPromotion, USACourseSubjectAssessment.CourseSubjectId) A ON " & _
                  "USACOURSESUBJECT.COURSESUBJECTID = A.CourseSubjectId) " & _
                  "LEFT JOIN (SELECT DISTINCT Count(USACourseSubjectAssessment.ConsiderPromotion) AS NCOUNT, USACourseSubjectAssessment.ConsiderPromotion, USACourseSubjectAssessment.CourseSubjectId " & _
                  "FROM USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId " & _
                  "WHERE (((USACourseFinalSetting.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)=""N"")) " & _
                  "GROUP BY USACourseSubjectAssessment.ConsiderPromotion, USACourseSubjectAssessment.CourseSubjectId " & _
                  ") B ON USACOURSESUBJECT.COURSESUBJECTID = B.CourseSubjectId " & _
                  "WHERE  A.YCOUNT<>0 AND B.NCOUNT <>0 "
        dt = getDataTable(strSQL, conSchool, Nothing)

        If dt.Rows.Count > 0 Then
            If cboSubject.SelectedValue = -9999L Then
                For c As Integer = 0 To cboSubject.Items.Count - 1
                    ' Checks stop at the first selected subject that has mixed flags.
                    If cboSubject.Items(c)(0) <> -9999L AndAlso dt.Select("CourseSubjectId=" & cboSubject.Items(c)(0)).Count > 0 Then Return True
                Next
                Return False
            ElseIf dt.Select("CourseSubjectId=" & cboSubject.SelectedValue).Count > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Blocks Generate with a message when checkConsiderPromotion finds mixed promotion flags for a
    ''' selected subject.
    ''' </summary>
    Private Function validPromotion() As Boolean
        If checkConsiderPromotion() Then
            uMsgE(" Can't generate subject for different promotion based Assessment Type")
            btnGenerate.Focus()
            Return False
        Else
            Return True
        End If
    End Function

#Region "Events"

    ''' <summary>
    ''' Builds the form and applies the permission checks to both action buttons. Any error goes to
    ''' errorTrap.
    ''' </summary>
    Private Sub frmFinalAssessment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
            btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSection_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            ' The cascade runs only while this combo is the active control. Refilling a combo from
            ' code while another control has focus raises its index change without running its
            ' cascade.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSection" Then
                ' A section change empties everything below it: course, term, subject and the
                ' grid.
                If cboSection.SelectedValue <> Nothing Then
                    fillCourse()
                    fillTerm()
                    fillSubject()
                    initGrid()
                    cboSection.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub CboCourse_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "CboCourse" Then
                ' A course change refills terms and subjects and clears the grid; the section
                ' stays as it is.
                If CboCourse.SelectedValue <> Nothing Then
                    fillTerm()
                    fillSubject()
                    initGrid()
                    CboCourse.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" Then
                ' A term change refills the subjects and, when a term value is present, shows the
                ' preview grid for it.
                If cboTerm.SelectedValue <> Nothing Then
                    fillSubject()
                    cboTerm.Focus()
                    If cboTerm.SelectedValue <> -9999L Then
                        fillGrid()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboSubject" Then
                cboSubject.Focus()
                ' A subject change refreshes the preview for the new subject selection.
                If cboSubject.SelectedValue <> Nothing AndAlso cboTerm.SelectedValue <> -9999L Then
                    fillGrid()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    Private Sub cboSection_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cboSection.KeyDown
        Try
            ' Pressing Enter moves focus along section, course, term, subject and then Generate.
            If e.KeyValue = Keys.Enter Then
                CboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub CboCourse_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnGenerate.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnRefresh.Click
        Try
            ' Refresh does exactly what the initial load did to the form's state.
            refreshForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            ' The wait cursor covers the close; the cursor is also reset on error.
            Cursor = Cursors.WaitCursor
            Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbRoundZero_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbRoundZero.CheckedChanged
        Try
            ' Each rounding button applies the same check and bold state that setFormat applies
            ' for its value, so loading and clicking look the same.
            If rbRoundZero.Checked Then
                rbRoundZero.Checked = True
                rbRoundOne.Checked = False
                rbRoundTwo.Checked = False
                rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbRoundOne_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbRoundOne.CheckedChanged
        Try
            If rbRoundOne.Checked Then
                rbRoundOne.Checked = True
                rbRoundZero.Checked = False
                rbRoundTwo.Checked = False
                rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbRoundTwo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbRoundTwo.CheckedChanged
        Try
            If rbRoundTwo.Checked Then
                rbRoundTwo.Checked = True
                rbRoundOne.Checked = False
                rbRoundZero.Checked = False
                rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Runs validation first, then the whole generation in one transaction, so either every row for
    ''' the run is kept or none is. The rounding choice is saved only after a successful commit.
    ''' </summary>
    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        Dim tranObj As OleDbTransaction = Nothing
        Dim Is_Tran_Began As Boolean = False
        Try
            If isValidGenerate() AndAlso validPromotion() Then
                Cursor = Cursors.WaitCursor
                uVisibleControls(True, pbPeriodicalAssessment, lblpbPercent, lblpbSubject)

                ' All inserts and deletes in GenerateConvertedMarks, including its reads, run on
                ' this transaction.
                tranObj = conSchool.BeginTransaction()
                Is_Tran_Began = True

                GenerateConvertedMarks(tranObj)

                pbPeriodicalAssessment.Value = 100
                lblpbPercent.Text = 100 & "%"
                uVisibleControls(False, pbPeriodicalAssessment, lblpbPercent, lblpbSubject)
                tranObj.Commit()
                Is_Tran_Began = False

                saveSettings()

                ' flagGenerate tells a run that wrote marks apart from one where no student had
                ' any marks.
                If flagGenerate = 1 Then
                    uMsgI("Generated Successfully")
                Else
                    uMsgI("No data to save")
                End If
                Cursor = Cursors.Default
            End If

        Catch ex As Exception
            uVisibleControls(False, pbPeriodicalAssessment, lblpbPercent, lblpbSubject)
            ' The rollback runs only when the transaction was started and not yet committed, which
            ' is what Is_Tran_Began tracks.
            If Is_Tran_Began Then tranObj.Rollback()
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Paints the subject column as merged cells: the text is drawn only on the first row of a run
    ''' of equal values, and a bottom line is drawn only where the next row's value differs, where
    ''' the next row is empty, or on the last row.
    ''' </summary>
    Private Sub gvAssessment_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles gvAssessment.CellPainting
        Try
            If e.ColumnIndex = 0 AndAlso e.RowIndex <> -1 Then

                Using gridBrush As Brush = New SolidBrush(Me.gvAssessment.GridColor), backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                    Using gridLinePen As Pen = New Pen(gridBrush)
                        ' Erase the cell.
                        e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

                        ' Draw the bottom grid line.
                        If (e.RowIndex <> (Me.gvAssessment.Rows.Count - 1)) Then
                            ' An empty next row always gets a closing line, so blank padding rows
                            ' below the data stay ruled.
                            If (Me.gvAssessment.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value IsNot Nothing) Then
                                If (e.RowIndex < Me.gvAssessment.Rows.Count - 1 AndAlso Me.gvAssessment.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value.ToString() <> e.Value.ToString()) Then
                                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                                End If
                            Else
                                e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                            End If
                        Else
                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If

                        ' Draw the right grid line.
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, _
                        e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)

                        ' Draw the text content of the cell, ignoring alignment.
                        If (e.Value IsNot Nothing) Then
                            ' A row with the same subject as the row above is left blank, so each
                            ' subject name appears once per run.
                            If (e.RowIndex > 0 AndAlso Me.gvAssessment.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString() = e.Value.ToString()) Then
                            Else
                                e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, CSng(e.CellBounds.X + 2), CSng(e.CellBounds.Y + 5), StringFormat.GenericDefault)
                            End If
                        End If
                        ' Setting Handled stops the default painting from drawing over the custom
                        ' borders and text.
                        e.Handled = True
                    End Using
                End Using
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same selection and rank checks as Generate, with delete wording, and asks for
    ''' confirmation before deleting in one transaction.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDbTransaction = Nothing
        Dim Is_Tran_Began As Boolean = False
        Try
            If isValidGenerate(1) Then
                If uMsgBoxDelete(cnstFormCaption, " Termly Conversion") Then
                    Cursor = Cursors.WaitCursor
                    flagDelete = 0

                    tranObj = conSchool.BeginTransaction()
                    Is_Tran_Began = True

                    deleteConvertMarks(tranObj)

                    tranObj.Commit()
                    Is_Tran_Began = False
                    ' flagDelete compared with Nothing means flagDelete equals 0, so the success
                    ' message is skipped when deleteConvertMarks has already reported that there
                    ' was nothing to delete.
                    If flagDelete = Nothing Then uMsgI("Deleted Succesfully")
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            ' Only an open transaction is rolled back; after Commit, Is_Tran_Began is False.
            If Is_Tran_Began Then tranObj.Rollback()

            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

End Class
