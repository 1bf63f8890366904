' Windows form that turns trial-level marks into periodic assessment results for a course, term,
' periodic assessment and one or all subjects, and deletes those results again. Cascading combo
' fills (section, course, term, periodic assessment, subject) supply the keys. Generate validates
' them and refuses when any rank list exists for the course and term, then runs
' GenerateConvertedMarks inside one OleDb transaction, which writes a header per subject, a mark
' row per student and a detail row per assessment, each graded with the course's grade bands.
' Delete removes the same three tables child-first, and many query helpers share the field dt.
Imports System.Data.OleDb
Public Class frmPeriodicalAssessmentConversion
    ''' <summary>
    ''' Shared result table: every query helper that returns a DataTable assigns its result here
    ''' before returning it, so dt only holds the most recent query; GenerateConvertedMarks also
    ''' reads dt directly right after its mark-detail id query, so no other helper may run between
    ''' that query and the loop that reads it.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Outcome marker of the last generate run: 1 when GenerateConvertedMarks found no mark rows
    ''' and returned early, 0 once it starts converting; btnGenerate_Click shows its success message
    ''' only when this is 0.
    ''' </summary>
    Dim flag As Integer
    Dim customCourseId As String
    ''' <summary>
    ''' Caption used as the key for the permission checks through isActionAvailable and as the title
    ''' of the delete confirmation box.
    ''' </summary>
    Const cnstFormCaption As String = "Periodic Assessment Conversion"
    ''' <summary>
    ''' Chooses which assessment ids feed the PT and Internal fields of each student's mark row; it
    ''' is set only by newTabulationUsedCourses after the user picks a course, and otherwise keeps
    ''' its last value, starting at False.
    ''' </summary>
    Dim newTabulation As Boolean = False
#Region "Form Load"
    ''' <summary>
    ''' Load-time setup: the title icon is applied first, then the same reset that the Refresh
    ''' button runs.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)
    End Sub
    ''' <summary>
    ''' Resets the whole form: reloads every combo, puts the section back on the placeholder
    ''' gcnstGenId, hides the progress bar and its labels, restores the stored rounding choice and
    ''' reapplies the save and delete permissions and the report link state.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        Me.cboSection.Select()
        Me.cboSection.SelectedValue = CInt(gcnstGenId)
        uVisibleControls(False, Me.pbPeriodicalAssessment, Me.lblpbPercent, Me.lblpbSubject)
        Me.lblpbSubject.Text = ""
        ' The rounding choice is stored per form under ROUNDING-FORMAT-METHOD as 0, 1 or 2 by
        ' saveSettings; when nothing is stored the two-decimal option is chosen, and any stored
        ' value other than 0 or 1 also ends on two decimals in setFormat.
        Dim rounding As String = getFormSettings(Me.Name, "ROUNDING-FORMAT-METHOD", conReg)
        If rounding = Nothing Then
            setFormat(2)
        Else
            setFormat(CInt(rounding))
        End If

        ' Generate and Delete are enabled only when the user's rights for this form allow the save
        ' and delete actions; the Load handler applies the same two checks again after init.
        Me.btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        Me.btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)

        ' The report link is disabled whenever MainMenu.mainMenuflagPac is set, and enabled
        ' otherwise.
        If MainMenu.mainMenuflagPac Then
            Me.lnkReport.Enabled = False
        Else
            Me.lnkReport.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Fill order matters: each fill reads the selected value of a combo filled before it (course
    ''' reads section, subject and term read course, periodic assessment reads term), so reordering
    ''' these calls would build a child list from a stale parent value.
    ''' </summary>
    Private Sub initCombo()
        fillSection()
        fillCourse()
        fillSubject()
        fillTerm()
        fillPeriodicalAssessment()
    End Sub
    ''' <summary>
    ''' Applies a stored rounding code to the three radio buttons: 0 selects whole numbers, 1
    ''' selects one decimal and anything else two decimals; the chosen button is drawn bold and the
    ''' other two regular, matching what the CheckedChanged handlers do when the user clicks.
    ''' </summary>
    Private Sub setFormat(ByVal rdFt As Integer)
        If rdFt = 0 Then
            Me.rbRoundZero.Checked = True
            Me.rbRoundOne.Checked = False
            Me.rbRoundTwo.Checked = False
            Me.rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            Me.rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            Me.rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        ElseIf rdFt = 1 Then
            Me.rbRoundOne.Checked = True
            Me.rbRoundZero.Checked = False
            Me.rbRoundTwo.Checked = False
            Me.rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            Me.rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Me.rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        Else
            Me.rbRoundTwo.Checked = True
            Me.rbRoundOne.Checked = False
            Me.rbRoundZero.Checked = False
            Me.rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Me.rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            Me.rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        End If
    End Sub

#End Region

#Region "Combo box"
    ''' <summary>
    ''' The data source is cleared first so the combo can be rebound; sections are ordered by
    ''' SlOrder.
    ''' </summary>
    Private Sub fillSection()
        Me.cboSection.DataSource = Nothing
        ucboFillBySort("SectionID", "Description", "Sections", Me.cboSection, conSchool, False, False, True, False, False, gCnst2, gGen_ASC, "SlOrder")
    End Sub
    ''' <summary>
    ''' Lists the courses of the selected section ordered by CourseOrder; while the section is still
    ''' the placeholder gcnstGenId the other branch runs, which has no SectionID filter and no
    ''' ordering column.
    ''' </summary>
    Private Sub fillCourse()
        Me.CboCourse.DataSource = Nothing
        If Me.cboSection.SelectedValue = gcnstGenId Then
            ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2" & Me.cboSection.SelectedValue, Me.CboCourse, conSchool, False, False, True, False, False, gCnst2, gGen_ASC)
        Else
            ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & Me.cboSection.SelectedValue, Me.CboCourse, conSchool, False, False, True, False, False, gCnst2, gGen_ASC, "CourseOrder")
        End If
    End Sub
    ''' <summary>
    ''' Lists only terms in which at least one trial is defined for some subject of Part
    ''' gcnstPart1Id of the selected course, found by joining course part, course subject, subject
    ''' assessment and subject trial; DISTINCT removes the repeats caused by several trials in one
    ''' term, and TermOrder sets the order.
    ''' </summary>
    Private Sub fillTerm()
        Me.cboTerm.DataSource = Nothing
        If Me.CboCourse.SelectedValue = gcnstGenId Then
            ' With no course chosen the 1=2 filter matches no term row, so no term is read from
            ' the table.
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", Me.cboTerm, conSchool, False, False, True, False, False, gCnst2, gGen_ASC)
        Else
            Dim strQuery As String = " USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN  USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN  USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId " & _
                " WHERE USACoursePart.CourseId=" & Me.CboCourse.SelectedValue & " AND USACoursePart.PartId=" & gcnstPart1Id
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", strQuery, Me.cboTerm, conSchool, False, False, True, False, False, gCnst2, gGen_ASC, "TermOrder")
        End If
    End Sub
    ''' <summary>
    ''' Lists the periodic assessments configured in USACoursePeriodicAssessment for the selected
    ''' course and term, once each, ordered by PeriodicOrder; both values are pasted into the SQL
    ''' text, so the course and term combos must already hold numeric ids here.
    ''' </summary>
    Private Sub fillPeriodicalAssessment()
        Me.cboPeriodicaAssessment.DataSource = Nothing
        If Me.cboTerm.SelectedValue = gcnstGenId Then
            ucboFillBySort("PeriodicAssessmentId", "PeriodicAssessment", "USAPeriodicAssessment WHERE 1=2", Me.cboPeriodicaAssessment, conSchool, False, False, True, False, False, gCnst2, gGen_ASC)
        Else
            Dim strQuery As String
            strQuery = " USACoursePeriodicAssessment INNER JOIN USAPeriodicAssessment On USACoursePeriodicAssessment.PeriodicAssessmentId = USAPeriodicAssessment.PeriodicAssessmentId  WHERE USACoursePeriodicAssessment.CourseId =" & Me.CboCourse.SelectedValue & " And USACoursePeriodicAssessment.TermId =" & Me.cboTerm.SelectedValue
            ucboFillBySort("DISTINCT USAPeriodicAssessment.PeriodicAssessmentId", "PeriodicAssessment", strQuery, Me.cboPeriodicaAssessment, conSchool, False, False, True, False, False, gCnst2, gGen_ASC, "PeriodicOrder")
        End If
    End Sub
    ''' <summary>
    ''' Subject values are CourseSubjectId, not SubjectId, taken from Part gcnstPart1Id of the
    ''' course; getSubjectId, GenerateConvertedMarks and deleteConvertMarks all treat the values as
    ''' CourseSubjectIds. The mandatory label is shown only while no course is chosen, and this fill
    ''' passes a different first flag to ucboFillBySort than the other fills.
    ''' </summary>
    Private Sub fillSubject()
        Me.cboSubject.DataSource = Nothing
        Me.cboSubject.Items.Clear()
        If Me.CboCourse.SelectedValue = gcnstGenId Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", Me.cboSubject, conSchool, False, False, True, False, False, gCnst2, gGen_ASC)
            Me.lblSubjectMandatory.Visible = True
        Else
            ucboFillBySort("CourseSubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & gcnstPart1Id & " AND CourseId=" & Me.CboCourse.SelectedValue, Me.cboSubject, conSchool, True, False, False, False, False, gCnst2, gGen_ASC)
            Me.lblSubjectMandatory.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Writes the subject id list used by isExistPeridicAssessment into cboSubject.Tag. For -9999
    ''' the loop starts at index 1, so the item at index 0 is left out, and reads column Id; the
    ''' first id is written bare and later ones get a leading comma, so items 1 and 2 with ids 11
    ''' and 12 give 11,12. For -9998 customCourseId is used, otherwise the single selected value.
    ''' </summary>
    Private Sub getSubjectId()
        Me.cboSubject.Tag = ""
        If Me.cboSubject.SelectedValue = -9999 Then
            For i As Integer = 1 To Me.cboSubject.Items.Count - 1
                If i = 1 Then
                    Dim drv As DataRowView = Me.cboSubject.Items(i)
                    Me.cboSubject.Tag = drv("Id").ToString()
                Else
                    Dim drv As DataRowView = Me.cboSubject.Items(i)
                    Me.cboSubject.Tag += "," & drv("Id").ToString()
                End If
            Next
        ElseIf Me.cboSubject.SelectedValue = -9998 Then
            Me.cboSubject.Tag = customCourseId
        Else
            Me.cboSubject.Tag = Me.cboSubject.SelectedValue
        End If
    End Sub
#End Region

#Region "Generate PAC"
    ''' <summary>
    ''' Returns the USACourseSubjectTrial rows, with their assessment, term and trial, of one course
    ''' subject in one term, limited to the given assessments and trials. Both id tables become
    ''' comma lists; one id is compared with = and several use IN, so assessments 3 and 5 with trial
    ''' 2 give AssessmentId IN(3,5) And TrialId =2. Both tables need at least one row, which the
    ''' only caller ensures, and the result also lands in the shared dt.
    ''' </summary>
    Public Function getCourseSubjectAssessmentTrialId(ByVal tranObj As OleDbTransaction, ByVal courseSubjectId As Long, ByVal assessmentId As DataTable, ByVal termId As Long, ByVal TrialId As DataTable) As DataTable
        Dim assessmentIds As String = String.Empty
        Dim trialIds As String = String.Empty
        For ass As Integer = 0 To assessmentId.Rows.Count - 1
            assessmentIds = assessmentIds & assessmentId.Rows(ass)("AssessmentId") & ","
        Next
        ' TrimEnd drops the trailing comma left by the loop, so 3,5, becomes 3,5; the trial list
        ' below is trimmed the same way.
        assessmentIds = assessmentIds.TrimEnd(",")
        For iTr As Integer = 0 To TrialId.Rows.Count - 1
            trialIds = trialIds & TrialId.Rows(iTr)("TrialId") & ","
        Next
        trialIds = trialIds.TrimEnd(",")
        Dim sqlStr As String
        sqlStr = "SELECT USACourseSubjectTrial.CourseSubjectTrialId,USACourseSubjectTrial.CourseSubjectAssessmentId,AssessmentId,TermId,TrialId From USACourseSubjectAssessment INNER Join " & _
                    " USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " & _
                    " Where USACourseSubjectAssessment.CourseSubjectId =" & courseSubjectId & " And USACourseSubjectTrial.TermId =" & termId
        If assessmentId.Rows.Count = 1 Then
            sqlStr = sqlStr & " And USACourseSubjectAssessment.AssessmentId =" & assessmentIds
        Else
            sqlStr = sqlStr & " And USACourseSubjectAssessment.AssessmentId IN(" & assessmentIds & ")"
        End If
        If TrialId.Rows.Count = 1 Then
            sqlStr = sqlStr & " And USACourseSubjectTrial.TrialId =" & trialIds
        Else
            sqlStr = sqlStr & " And USACourseSubjectTrial.TrialId IN(" & trialIds & ")"
        End If
        dt = getDataTable(sqlStr, conSchool, tranObj)
        Return dt
    End Function
    ''' <summary>
    ''' Loads the conversion rules of the selected course, term and periodic assessment: one row per
    ''' subject, assessment and trial, carrying ConvertScore and ConvertFunction. A subject
    ''' assessment appears only when it has a trial in the same term whose TrialId is listed in the
    ''' periodic detail, so the number of rows for one subject and assessment equals its configured
    ''' trials, which the average function later divides by. subjectIds is an IN list when all
    ''' subjects are chosen, otherwise one id.
    ''' </summary>
    Private Function getPeriodicalAssessmentTrialDet(ByVal tranObj As OleDbTransaction, ByVal subjectIds As String) As DataTable
        Dim sqlStr As String = "SELECT USACoursePeriodicAssessmentDet.CoursePeriodicDetId, USACoursePeriodicAssessment.AssessmentId, USACoursePeriodicAssessmentDet.TrialId, " & _
                    " USACoursePeriodicAssessmentDet.ConvertScore, USACoursePeriodicAssessmentDet.ConvertFunction, USACourseSubjectAssessment.CourseSubjectId " & _
                    " FROM((USACourseSubjectAssessment INNER JOIN USACoursePeriodicAssessment ON USACourseSubjectAssessment.AssessmentId = USACoursePeriodicAssessment.AssessmentId) INNER JOIN  USACoursePeriodicAssessmentDet On USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId) INNER JOIN" & _
                    " USACourseSubjectTrial On (USACourseSubjectTrial.CourseSubjectAssessmentId = USACourseSubjectAssessment.CourseSubjectAssessmentId) And  (USACourseSubjectTrial.TrialId = USACoursePeriodicAssessmentDet.TrialId)" & _
                    " And (USACourseSubjectTrial.TermId = USACoursePeriodicAssessment.TermId) And (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
                    " WHERE(((USACoursePeriodicAssessment.CourseId)=" & Me.CboCourse.SelectedValue & ") And ((USACoursePeriodicAssessment.TermId)=" & Me.cboTerm.SelectedValue & ") And ((USACoursePeriodicAssessment.PeriodicAssessmentId)=" & Me.cboPeriodicaAssessment.SelectedValue & "))"
        If Me.cboSubject.SelectedValue = -9999 Then
            sqlStr = sqlStr & " And ((USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & ")) "
        Else
            sqlStr = sqlStr & " And USACourseSubjectAssessment.CourseSubjectId=" & subjectIds
        End If
        ' Rows come back in PeriodicOrder of the periodic assessment configuration.
        sqlStr = sqlStr & " Order By USACoursePeriodicAssessment.PeriodicOrder"
        dt = getDataTable(sqlStr, conSchool, tranObj)
        Return dt
    End Function
    ''' <summary>
    ''' Returns every entered mark of one course subject in the selected term, restricted to the
    ''' given CourseSubjectTrialIds: one row per student per trial, with Mark, MaxMark, Attendance
    ''' and the AssessmentId reached through the trial's subject assessment. The id list uses = for
    ''' a single id and IN for several, so the table must hold at least one row.
    ''' </summary>
    Private Function getTrialMarkDetails(ByVal tranObj As OleDbTransaction, ByVal courseSubjectTrialId As DataTable, ByVal courseSubjectId As Long) As DataTable
        Dim cstrIds As String = String.Empty
        For cst As Integer = 0 To courseSubjectTrialId.Rows.Count - 1
            cstrIds = cstrIds & courseSubjectTrialId.Rows(cst)("CourseSubjectTrialId") & ","
        Next
        cstrIds = cstrIds.TrimEnd(",")
        Dim sqlStr As String
        sqlStr = "Select USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark,MaxMark, USATrialMarkEntryDet.Attendance, " & _
        " USATrialMarkEntry.CourseSubjectTrialId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubjectAssessment.AssessmentId" & _
        " FROM USACourseSubjectAssessment INNER JOIN ((USATrialMarkEntry INNER JOIN USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) INNER JOIN " & _
        " USACourseSubjectTrial On USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & _
        " WHERE USATrialMarkEntry.CourseSubjectId=" & courseSubjectId & " And USATrialMarkEntry.TermId=" & Me.cboTerm.SelectedValue
        If courseSubjectTrialId.Rows.Count = 1 Then
            sqlStr = sqlStr & " And USATrialMarkEntry.CourseSubjectTrialId=" & cstrIds
        Else
            sqlStr = sqlStr & " And USATrialMarkEntry.CourseSubjectTrialId In(" & cstrIds & ")"
        End If
        dt = getDataTable(sqlStr, conSchool, tranObj)
        Return dt
    End Function
    ''' <summary>
    ''' Looks up the header row for this subject, term and periodic assessment and returns its
    ''' PAFinalId, taking the first row when several exist, or -1 when none exists;
    ''' GenerateConvertedMarks uses -1 to decide between inserting a new header and clearing the
    ''' marks of the existing one.
    ''' </summary>
    Private Function isExistInPeriodicalAssessmentFinal(ByVal tranObj As OleDbTransaction, ByVal courseSubjectId As Long) As Long
        Dim paFinalId As Long
        Dim sqlStr As String = "Select USAPeriodicAssessmentFinal.PAFinalId FROM USAPeriodicAssessmentFinal WHERE USAPeriodicAssessmentFinal.CourseSubjectId=" & courseSubjectId & _
                    " And USAPeriodicAssessmentFinal.TermId=" & Me.cboTerm.SelectedValue & " And USAPeriodicAssessmentFinal.PeriodicAssessmentId=" & Me.cboPeriodicaAssessment.SelectedValue
        dt = getDataTable(sqlStr, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            paFinalId = dt.Rows(0)("PAFinalId")
        Else
            paFinalId = -1
        End If
        Return paFinalId
    End Function
    ''' <summary>
    ''' Grade bands, each a GradeId with MinPercentage and MaxPercentage, of the grade type set on
    ''' Part gcnstPart1Id of the selected course; every grade lookup in GenerateConvertedMarks
    ''' selects from this table with both ends inclusive.
    ''' </summary>
    Private Function getGrade(ByVal tranObj As OleDbTransaction) As DataTable
        Dim strSql As String
        strSql = "Select USAGradeMaster.GradeId, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage FROM USACoursePart INNER JOIN USAGradeMaster On USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId WHERE USACoursePart.CourseId=" & Me.CboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id
        dt = getDataTable(strSql, conSchool, tranObj)
        Return dt
    End Function
    ''' <summary>
    ''' True only when the selected periodic assessment has PromotionBased equal to Y; only then
    ''' does GenerateConvertedMarks fill the PT, Internal, PT+Internal and Separate fields,
    ''' otherwise it writes them as Null. The query runs inside the generate transaction.
    ''' </summary>
    Private Function checkPAPass(ByVal tranObj As OleDbTransaction) As Boolean
        Dim cmd As New OleDbCommand
        Dim sqlStr As String = String.Empty
        sqlStr = "Select PromotionBased FROM USAPeriodicAssessment WHERE PeriodicAssessmentId=" & Me.cboPeriodicaAssessment.SelectedValue
        cmd = New OleDbCommand(sqlStr, conSchool, tranObj)
        If cmd.ExecuteScalar() = "Y" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Checks the four combos in on-screen order and stops at the first one still on the
    ''' placeholder, showing its message and focusing it; the rank check comes last, so it only
    ''' queries once all ids are real. A rank list already generated for the course and term blocks
    ''' generation.
    ''' </summary>
    Private Function isValidGenerate() As Boolean
        If Me.cboSection.SelectedValue = gcnstGenId Then
            uMsgE(" Select Section")
            Me.cboSection.Focus()
            Return False
        ElseIf Me.CboCourse.SelectedValue = gcnstGenId Then
            uMsgE(" Select Course")
            Me.CboCourse.Focus()
            Return False
        ElseIf Me.cboTerm.SelectedValue = gcnstGenId Then
            uMsgE(" Select Term")
            Me.cboTerm.Focus()
            Return False
        ElseIf Me.cboPeriodicaAssessment.SelectedValue = gcnstGenId Then
            uMsgE(" Select Periodic Assessment Group")
            Me.cboPeriodicaAssessment.Focus()
            Return False
        ElseIf IsRankGeneratedSave() Then
            btnGenerate.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Checks trial (assessment), periodic and term rank lists in that order and returns True at
    ''' the first one found for the course and term. A non-zero isImport suppresses the messages but
    ''' still returns True. The checks ignore the periodic assessment and the subject, so any rank
    ''' generated in the term blocks every periodic assessment of that term.
    ''' </summary>
    Private Function IsRankGeneratedSave(Optional ByVal isImport As Integer = 0) As Boolean
        If IsAssessmentRankSave() Then
            If isImport = 0 Then
                uMsgE("Can't Generate; Assessment Rank is already Generated")
            End If
            Return True
        ElseIf IsPeriodicRankSave() Then
            If isImport = 0 Then
                uMsgE("Can't Generate; Periodic Assessment Rank is already Generated")
            End If
            Return True
        ElseIf IsTermRankSave() Then
            If isImport = 0 Then
                uMsgE("Can't Generate; Term Rank is already Generated")
            End If
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' True when any trial rank list of the selected term and course has a detail row for a subject
    ''' of PartId 1, written here as a literal rather than gcnstPart1Id. The query runs on conSchool
    ''' without a transaction; btnGenerate_Click calls these checks before BeginTransaction.
    ''' </summary>
    Private Function IsAssessmentRankSave() As Boolean
        Dim sqlStr As String
        Dim tmptable As New DataTable
        sqlStr = "SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & Me.CboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        tmptable = getDataTable(sqlStr, conSchool)
        If tmptable.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same test against the periodic rank list tables for the selected course and term, limited to
    ''' subjects of PartId 1.
    ''' </summary>
    Private Function IsPeriodicRankSave() As Boolean
        Dim sqlStr As String
        Dim tmptable As New DataTable
        sqlStr = "SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & Me.CboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        tmptable = getDataTable(sqlStr, conSchool)
        If tmptable.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same test against the term rank list tables for the selected course and term, limited to
    ''' subjects of PartId 1.
    ''' </summary>
    Private Function IsTermRankSave() As Boolean
        Dim sqlStr As String
        Dim tmptable As New DataTable
        sqlStr = "SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & Me.CboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        tmptable = getDataTable(sqlStr, conSchool)
        If tmptable.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Delete counterpart of IsRankGeneratedSave: the same three checks in the same order, but with
    ''' Can't Delete messages and no way to stay silent.
    ''' </summary>
    Private Function IsRankGeneratedDelete() As Boolean
        If IsAssessmentRankDelete() Then
            uMsgE("Can't Delete; Assessment Rank is already Generated")
            Return True
        ElseIf IsPeriodicRankDelete() Then
            uMsgE("Can't Delete; Periodic Assessment Rank is already Generated")
            Return True
        ElseIf IsTermRankDelete() Then
            uMsgE("Can't Delete; Term Rank is already Generated")
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same query as IsAssessmentRankSave; keeping the two identical keeps generate and delete
    ''' blocked by the same rank rows.
    ''' </summary>
    Private Function IsAssessmentRankDelete() As Boolean
        Dim sqlStr As String
        Dim tmptable As New DataTable
        sqlStr = "SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & Me.CboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        tmptable = getDataTable(sqlStr, conSchool)
        If tmptable.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same query as IsPeriodicRankSave, used on the delete path.
    ''' </summary>
    Private Function IsPeriodicRankDelete() As Boolean
        Dim sqlStr As String
        Dim tmptable As New DataTable
        sqlStr = "SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & Me.CboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        tmptable = getDataTable(sqlStr, conSchool)
        If tmptable.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same query as IsTermRankSave, used on the delete path.
    ''' </summary>
    Private Function IsTermRankDelete() As Boolean
        Dim sqlStr As String
        Dim tmptable As New DataTable
        sqlStr = "SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & Me.CboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))"
        tmptable = getDataTable(sqlStr, conSchool)
        If tmptable.Rows.Count > 0 Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Delete PAC"
    ''' <summary>
    ''' Same placeholder checks as isValidGenerate, then refuses when no converted marks exist for
    ''' the selection, and only then checks rank lists; because the existence check comes first, an
    ''' empty selection reports No data to delete rather than a rank message.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If Me.cboSection.SelectedValue = gcnstGenId Then
            uMsgE(" Select Section")
            Me.cboSection.Focus()
            Return False
        ElseIf Me.CboCourse.SelectedValue = gcnstGenId Then
            uMsgE(" Select Course")
            Me.CboCourse.Focus()
            Return False
        ElseIf Me.cboTerm.SelectedValue = gcnstGenId Then
            uMsgE(" Select Term")
            Me.cboTerm.Focus()
            Return False
        ElseIf Me.cboPeriodicaAssessment.SelectedValue = gcnstGenId Then
            uMsgE(" Select Periodic Assessment Group")
            Me.cboPeriodicaAssessment.Focus()
            Return False
        ElseIf Not isExistPeridicAssessment() Then
            uMsgE("No data to delete")
            Me.cboPeriodicaAssessment.Focus()
            Return False
        ElseIf IsRankGeneratedDelete() Then
            btnGenerate.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Calls getSubjectId first because the IN list of the query is read from cboSubject.Tag. The
    ''' joins reach down to USAPeriodicAssessmentFinalMarkDet, so a header or mark row without any
    ''' detail rows counts as no data. ExecuteScalar gives 1 for the first matching row; with no row
    ''' it gives Nothing, which does not equal 1, so the result is False.
    ''' </summary>
    Private Function isExistPeridicAssessment() As Boolean
        Dim cmd As New OleDbCommand
        getSubjectId()
        Dim sqlStr As String = "SELECT 1 AS Expr1" & vbCrLf & _
                                "FROM  (USATermMaster INNER JOIN (((((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACoursePeriodicAssessment ON Courses.CourseId = USACoursePeriodicAssessment.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON (USACoursePeriodicAssessment.PeriodicAssessmentId = USAPeriodicAssessmentFinal.PeriodicAssessmentId) AND (USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId)) INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON (USATermMaster.TermId = USAPeriodicAssessmentFinal.TermId) AND (USATermMaster.TermId = USACoursePeriodicAssessment.TermId)) INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId" & vbCrLf & _
                                "WHERE (((Courses.CourseID)=" & Me.CboCourse.SelectedValue & ") AND ((USATermMaster.TermId)=" & Me.cboTerm.SelectedValue & ") AND ((USACoursePeriodicAssessment.PeriodicAssessmentId)=" & Me.cboPeriodicaAssessment.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId) in (" & Me.cboSubject.Tag & ")))"
        cmd = New OleDbCommand(sqlStr, conSchool)
        If cmd.ExecuteScalar() = 1 Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region "convert mark calc"
    ''' <summary>
    ''' Counts mark-entry detail rows, one per student per trial, for the subject, assessment and
    ''' trial lists built by GenerateConvertedMarks in the selected term; this count, not a count of
    ''' distinct students, is the progress total, and the progress counter adds the same kind of
    ''' rows. Either list being empty returns 0, which makes the caller stop with No data to
    ''' generate.
    ''' </summary>
    Private Function getStudentCount(ByVal tranObj As OleDbTransaction, ByVal selectSubject As String, ByVal selectAssess As String, ByVal selectTrial As String) As Integer
        If Not (String.IsNullOrEmpty(selectAssess) Or String.IsNullOrEmpty(selectTrial)) Then
            Dim strStr As String
            strStr = "Select Count(*) As studentList FROM(USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry On USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
                        " INNER JOIN USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " & _
                        " WHERE USACourseSubjectAssessment.CourseSubjectId In(" & selectSubject & ") And USACourseSubjectAssessment.AssessmentId In(" & selectAssess & ") And USACourseSubjectTrial.TermId =" & Me.cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId In(" & selectTrial & ")"
            ' COUNT(*) yields exactly one row, so the value is read from its first row.
            dt = getDataTable(strStr, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                Return CInt(dt.Rows(0)("studentList"))
            End If
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Shows progress as a percentage of rows written, e.g. 45 of 120 gives 37.5 before ourRound.
    ''' totCnt is never 0 here because GenerateConvertedMarks leaves before the loop when the count
    ''' is 0.
    ''' </summary>
    Private Sub setProgressBar(ByVal totCnt As Long, ByVal curTot As Long)
        Dim percent As Decimal = (curTot / totCnt) * 100
        percent = ourRound(percent)
        Me.pbPeriodicalAssessment.Value = percent
        Me.lblpbPercent.Text = ourRound(percent) & "%"
    End Sub
    ''' <summary>
    ''' Converts a mark into a percentage of maxMark rounded with ourRound, e.g. 18 of 25 gives 0.72
    ''' * 100 = 72. A zero mark returns 0 without dividing, so a component with no maximum and no
    ''' mark yields 0; a non-zero mark needs a non-zero maxMark, since Decimal division by zero
    ''' raises an error.
    ''' </summary>
    Private Function getPercent(ByVal mark As Decimal, ByVal maxMark As Decimal) As Decimal
        If mark = 0.0 Then
            Return 0.0
        Else
            Dim avg As Decimal = 0.0
            Dim convertmarks As Decimal = 0.0
            avg = (mark / maxMark)
            convertmarks = avg * 100
            convertmarks = ourRound(convertmarks)
            Return convertmarks
        End If
    End Function
    ''' <summary>
    ''' Shows the subject name followed by completed under the progress bar once all of that
    ''' subject's students are written; the lookup runs inside the transaction and replaces dt.
    ''' </summary>
    Private Sub completeSubject(ByVal courseSubjectIds As Long, ByVal tranObj As OleDbTransaction)
        Dim strStr As String
        strStr = "Select USASubjectMaster.SubjectName FROM USASubjectMaster INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
                        " WHERE USACourseSubject.CourseSubjectId=" & courseSubjectIds
        dt = getDataTable(strStr, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            Me.lblpbSubject.Text = dt.Rows(0)("SubjectName") & " completed"
            Me.lblpbSubject.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Rounds with the method picked by the radio buttons: ourRound for whole numbers,
    ''' getOneDecimals, or getTwoDecimals. It returns a String, which callers assign back into
    ''' Decimal variables, so each rounded value is converted back to Decimal before further
    ''' arithmetic.
    ''' </summary>
    Private Function roundOption(ByVal marks As Decimal) As String
        If Me.rbRoundZero.Checked Then
            Return ourRound(marks)
        ElseIf Me.rbRoundOne.Checked Then
            Return getOneDecimals(marks)
        Else
            Return getTwoDecimals(marks)
        End If

    End Function
    ''' <summary>
    ''' Generates the converted marks inside the caller's transaction. It gathers the conversion
    ''' rules of the chosen subjects, then for each subject with rules, matching trials and entered
    ''' marks it ensures a header row, clears that header's old marks, and for each student writes
    ''' one mark row plus one detail row per assessment, then fills totals, grades and promotion
    ''' fields. Locals tmpTerm and dtTerm hold distinct AssessmentIds and distinct TrialIds
    ''' respectively.
    ''' </summary>
    Private Sub GenerateConvertedMarks(ByVal tranObj As OleDbTransaction)
        Me.lblpbPercent.Text = "0%"
        Dim dtPAT As New DataTable
        Dim dtTmp As New DataTable
        Dim tmpTerm As New DataTable
        Dim dtAssess As New DataTable
        Dim dtTrialMark As New DataTable
        Dim dtTerm As New DataTable
        Dim dtSelTrial As New DataTable
        Dim distInfo As New DataTable
        Dim tmpInfo As New DataTable
        Dim dtPAF As New DataTable
        Dim dtGrade As New DataTable
        Dim tmpStd As New DataTable
        Dim selectAssess As String = String.Empty
        Dim selectTrial As String = String.Empty
        Dim selectSubject As String = String.Empty
        Dim subjectId As New ArrayList
        Dim rowsdef() As DataRow
        Dim rowsdefcnt() As DataRow
        Dim rowdef() As DataRow
        Dim rowgrd() As DataRow
        Dim paFinalIId, paFinalId, paFinalMarkId, totStudCnt, curStudCnt As Long
        Dim htaddPAF As New Hashtable
        Dim tmppAssess, percentPAT, percentIAT, percentSM, percentASM, percentAT, percentBTM, percentLATM As Decimal
        Dim sumAssess, sumPAT, sumIAT, sumSM, sumASM, sumAT, sumBTM, sumLATM, convertmarks, convertationMarks, getPercentages As Decimal
        Dim PTInternal, PTPercent, InternalPercent, IAtPercent, SMPercent, ASMPercent, TotPercent, LASMPercent, LBTMPercent As Decimal
        Dim tmppercentSM As New ArrayList
        Dim subjectArr As New ArrayList
        Dim gradeid As Long
        ' When all subjects (-9999) are chosen, every item value except -9999 is read from column
        ' 0 into both the subject list and a comma list, so values -9999, 11 and 12 give 11,12;
        ' otherwise the single selected CourseSubjectId is used for both.
        If Me.cboSubject.SelectedValue = -9999 Then
            For i As Integer = 0 To Me.cboSubject.Items.Count - 1
                If Me.cboSubject.Items(i)(0) <> -9999 Then
                    subjectId.Add(Me.cboSubject.Items(i)(0))
                    selectSubject = selectSubject & Me.cboSubject.Items(i)(0) & ","
                End If
            Next
            selectSubject = selectSubject.TrimEnd(",")
        Else
            selectSubject = Me.cboSubject.SelectedValue
            subjectId.Add(Me.cboSubject.SelectedValue)
        End If


        ' The distinct AssessmentIds and TrialIds over all chosen subjects become the comma lists
        ' for the student count; the TrialId table dtTerm is also passed to every subject's trial
        ' lookup, so each subject is matched against the trials of all chosen subjects together.
        dtPAT = getPeriodicalAssessmentTrialDet(tranObj, selectSubject)
        dtAssess = dtPAT.DefaultView.ToTable(True, "AssessmentId")
        For i As Integer = 0 To dtAssess.Rows.Count - 1
            selectAssess = selectAssess & dtAssess.Rows(i)("AssessmentId") & ","
        Next
        selectAssess = selectAssess.TrimEnd(",")
        dtTerm = dtPAT.DefaultView.ToTable(True, "TrialId")
        For i As Integer = 0 To dtTerm.Rows.Count - 1
            selectTrial = selectTrial & dtTerm.Rows(i)("TrialId") & ","
        Next
        selectTrial = selectTrial.TrimEnd(",")
        ' One row per distinct assessment, ConvertScore and ConvertFunction combination; the loops
        ' below always read rowgrd(0), so if one assessment carried differing settings across rows
        ' only its first combination is used.
        distInfo = dtPAT.DefaultView.ToTable(True, "AssessmentId", "ConvertScore", "ConvertFunction")
        dtGrade = getGrade(tranObj)
        Dim minPercent As Integer
        ' The grade whose MinPercentage equals minPercent serves as the lowest grade for absent
        ' students and for failed promotion checks. When dtGrade holds no rows, minPercent
        ' is set to 0.
        If dtGrade.Rows.Count > 0 Then
            minPercent = dtGrade.Compute("MIN(MinPercentage)", "")
        Else
            minPercent = 0
        End If
        Dim checkPASS As Boolean = False
        ' Both the promotion flag and the student count are fetched once per run and reused for
        ' every subject and student.
        checkPASS = checkPAPass(tranObj)
        totStudCnt = getStudentCount(tranObj, selectSubject, selectAssess, selectTrial)

        ' Nothing was entered for the selection: flag 1 suppresses the success message, and the
        ' caller still commits the transaction, which holds no writes at this point.
        If totStudCnt = 0 Then
            flag = 1
            uMsgE("No data to generate")
            btnGenerate.Focus()
            Exit Sub
        End If

        flag = 0
        uVisibleControls(True, Me.pbPeriodicalAssessment, Me.lblpbPercent)
        Me.pbPeriodicalAssessment.Minimum = 0
        Me.pbPeriodicalAssessment.Maximum = 100
        curStudCnt = 0
        ' Subjects are processed one at a time; a subject is skipped without any write when it has
        ' no conversion rows, no matching trials or no entered marks.
        For j As Integer = 0 To subjectId.Count - 1
            rowsdef = dtPAT.Select("CourseSubjectId=" & subjectId(j))
            ' CopyToDataTable throws on an empty row array, so an empty match clears dtTmp
            ' instead; clearing also stops the previous subject's rows from being reused for this
            ' one.
            If rowsdef.Count = 0 Then
                dtTmp.Rows.Clear()
            Else
                dtTmp = rowsdef.CopyToDataTable
            End If
            If dtTmp.Rows.Count > 0 Then
                tmpTerm = dtTmp.DefaultView.ToTable(True, "AssessmentId")
                ' tmpTerm holds this subject's distinct AssessmentIds and drives the
                ' per-assessment loop for every student of the subject; the existing header, if
                ' any, is looked up before any write.
                paFinalId = isExistInPeriodicalAssessmentFinal(tranObj, subjectId(j))
                'gets Course Subject Assessment with Trail
                dtSelTrial = getCourseSubjectAssessmentTrialId(tranObj, subjectId(j), tmpTerm, Me.cboTerm.SelectedValue, dtTerm)

                If dtSelTrial.Rows.Count > 0 Then
                    dtTrialMark = getTrialMarkDetails(tranObj, dtSelTrial, subjectId(j))
                    If dtTrialMark.Rows.Count > 0 Then
                        ' First run for this subject, term and periodic assessment: a header row
                        ' with a new id from getNewId is inserted, and the id is kept in
                        ' paFinalIId for the mark rows below.
                        If paFinalId = -1 Then
                            'add data in periodic assessment final
                            htaddPAF = New Hashtable
                            paFinalIId = getNewId("PAFinalId", "USAPeriodicAssessmentFinal", conSchool, tranObj)
                            htaddPAF.Add("PAFinalId", paFinalIId)
                            htaddPAF.Add("CourseSubjectId", subjectId(j))
                            htaddPAF.Add("TermId", Me.cboTerm.SelectedValue)
                            htaddPAF.Add("PeriodicAssessmentId", Me.cboPeriodicaAssessment.SelectedValue)
                            saveRecords("USAPeriodicAssessmentFinal", htaddPAF, , conSchool, tranObj)
                        Else
                            ' A rerun keeps the existing header but deletes its detail rows first
                            ' and its mark rows second, so no detail row is left pointing at a
                            ' removed mark row; the detail ids are read into dt and joined into an
                            ' IN list, e.g. 501,502,507.
                            Dim mrkIds As String = String.Empty
                            Dim getmrk As String = "Select PAFinalMarkDetId FROM USAPeriodicAssessmentFinalMark INNER JOIN " & _
                                                    " USAPeriodicAssessmentFinalMarkDet On USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId " & _
                                                    " WHERE USAPeriodicAssessmentFinalMark.PAFinalId=" & paFinalId
                            dt = getDataTable(getmrk, conSchool, tranObj)
                            For mrk As Integer = 0 To dt.Rows.Count - 1
                                mrkIds = mrkIds & dt.Rows(mrk)("PAFinalMarkDetId") & ","
                            Next
                            mrkIds = mrkIds.TrimEnd(",")
                            deleteRecords("USAPeriodicAssessmentFinalMarkDet", "PAFinalMarkDetId In (" & mrkIds & ")", conSchool, tranObj)
                            deleteRecords("USAPeriodicAssessmentFinalMark", "PAFinalId=" & paFinalId, conSchool, tranObj)
                            paFinalIId = paFinalId
                        End If
                        ' One pass per distinct AdmissionNo among the marks; tmpStd holds that
                        ' student's rows across all trials of the subject, and every accumulator
                        ' is reset so no value carries over from the previous student.
                        dtPAF = dtTrialMark.DefaultView.ToTable(True, "AdmissionNo")
                        For paf As Integer = 0 To dtPAF.Rows.Count - 1
                            tmpStd = dtTrialMark.Select("AdmissionNo=" & dtPAF.Rows(paf)("AdmissionNo")).CopyToDataTable
                            sumAT = 0.0 : percentAT = 0.0 : sumPAT = 0.0 : percentPAT = 0.0 : sumIAT = 0.0 : percentIAT = 0.0 : sumSM = 0.0
                            percentSM = 0.0 : sumLATM = 0.0 : percentLATM = 0.0 : sumBTM = 0.0 : percentBTM = 0.0 : sumASM = 0.0 : percentASM = 0.0
                            If tmpStd.Rows.Count > 0 Then
                                ' The mark row is inserted with Null totals before the detail rows
                                ' so they can reference its PAFinalMarkId; the totals are written
                                ' into the same row once all assessments are done.
                                paFinalMarkId = getNewId("PAFinalMarkId", "USAPeriodicAssessmentFinalMark", conSchool, tranObj)
                                htaddPAF = New Hashtable
                                htaddPAF.Add("PAFinalMarkId", paFinalMarkId)
                                htaddPAF.Add("PAFinalId", paFinalIId)
                                htaddPAF.Add("AdmissionNo", dtPAF.Rows(paf)("AdmissionNo"))
                                htaddPAF.Add("TotalMark", DBNull.Value)
                                htaddPAF.Add("TotalMarkInPer", DBNull.Value)
                                htaddPAF.Add("TotalMaxMark", DBNull.Value)
                                htaddPAF.Add("TotalGradeId", DBNull.Value)
                                saveRecords("USAPeriodicAssessmentFinalMark", htaddPAF, , conSchool, tranObj)
                                ' For each assessment of the subject, tmpInfo receives the
                                ' student's rows for it (one per trial) or is cleared when there
                                ' are none, and rowgrd receives the assessment's ConvertScore and
                                ' ConvertFunction.
                                For d As Integer = 0 To tmpTerm.Rows.Count - 1
                                    rowsdef = tmpStd.Select("AssessmentId=" & tmpTerm.Rows(d)("AssessmentId"))
                                    If rowsdef.Count = 0 Then
                                        tmpInfo.Rows.Clear()
                                    Else
                                        tmpInfo = rowsdef.CopyToDataTable
                                    End If
                                    rowgrd = distInfo.Select("AssessmentId=" & tmpTerm.AsEnumerable()(d)("AssessmentId"))
                                    ' rowsdefcnt counts the configured trials of this subject and
                                    ' assessment, the divisor of the average below, so a trial
                                    ' without an entry for this student counts as zero rather than
                                    ' being left out of the average.
                                    If tmpInfo.Rows.Count > 0 Then
                                        'finding attendance and convect mark
                                        rowsdefcnt = dtTmp.Select("AssessmentId=" & tmpTerm.AsEnumerable()(d)("AssessmentId"))
                                        ' Conversion happens only when the student was present
                                        ' (Attendance P) in at least one trial; then every row,
                                        ' present or not, is scaled as Mark / MaxMark *
                                        ' ConvertScore, with a Null mark counting as 0.
                                        Dim calcMark() As DataRow = tmpInfo.Select("Attendance='P'")
                                        tmppAssess = 0 : sumAssess = 0 : getPercentages = 0 : convertationMarks = 0
                                        tmppercentSM.Clear()
                                        If calcMark.Count > 0 Then
                                            For cMark As Integer = 0 To tmpInfo.Rows.Count - 1
                                                If Not IsDBNull(tmpInfo.Rows(cMark)("Mark")) Then
                                                    tmppAssess = tmpInfo.Rows(cMark)("Mark") / tmpInfo.Rows(cMark)("MaxMark") * rowgrd(0)("ConvertScore")
                                                Else
                                                    tmppAssess = 0
                                                End If
                                                tmppercentSM.Add(tmppAssess)
                                            Next
                                            ' Function A averages over configured trials:
                                            ' ConvertScore 10 and three trials with 18/20, 15/20
                                            ' and a Null mark give 9, 7.5 and 0, so 16.5 / 3 =
                                            ' 5.5, rounded per the chosen option, and 5.5 / 10 *
                                            ' 100 = 55 percent.
                                            If rowgrd(0)("ConvertFunction") = "A" Then
                                                For s As Integer = 0 To tmppercentSM.Count - 1
                                                    sumAssess = sumAssess + tmppercentSM(s)
                                                Next
                                                getPercentages = sumAssess / rowsdefcnt.Count
                                                getPercentages = roundOption(getPercentages)
                                                convertationMarks = (getPercentages / rowgrd(0)("ConvertScore")) * 100
                                            ElseIf rowgrd(0)("ConvertFunction") = "B" Then
                                                ' Function B keeps the highest scaled value,
                                                ' starting from 0: with 9 and 7.5 out of
                                                ' ConvertScore 10 the mark is 9 and the percentage
                                                ' 90.
                                                For s As Integer = 0 To tmppercentSM.Count - 1
                                                    If sumAssess < tmppercentSM(s) Then
                                                        sumAssess = tmppercentSM(s)
                                                    End If
                                                Next
                                                getPercentages = sumAssess
                                                getPercentages = roundOption(getPercentages)
                                                convertationMarks = (getPercentages / rowgrd(0)("ConvertScore")) * 100
                                            Else
                                                ' Any other function takes the first scaled row of
                                                ' tmpInfo as the mark.
                                                getPercentages = tmppercentSM(0)
                                                getPercentages = roundOption(getPercentages)
                                                convertationMarks = (getPercentages / rowgrd(0)("ConvertScore")) * 100
                                            End If
                                            ' The percentage is rounded before the band lookup,
                                            ' and bands match inclusively at both ends, so 55
                                            ' falls in a band from 50 to 59.
                                            convertationMarks = ourRound(convertationMarks)
                                            'finding grade of the mark
                                            rowdef = dtGrade.Select("MinPercentage<=" & convertationMarks & " AND MaxPercentage>=" & convertationMarks)
                                        Else
                                            ' Absent in every trial: mark and percentage are 0 and
                                            ' the grade is the band whose MinPercentage equals
                                            ' minPercent.
                                            getPercentages = 0
                                            convertationMarks = 0
                                            rowdef = dtGrade.Select("MinPercentage=" & minPercent)
                                        End If


                                        ' Detail row: Mark holds the converted score, MaxMark the
                                        ' ConvertScore and MarkInPer the percentage; GradeId is
                                        ' left out of the row when no band matched.
                                        htaddPAF = New Hashtable
                                        htaddPAF.Add("AssessmentId", tmpTerm.AsEnumerable()(d)("AssessmentId"))
                                        htaddPAF.Add("PAFinalMarkDetId", getNewId("PAFinalMarkDetId", "USAPeriodicAssessmentFinalMarkDet", conSchool, tranObj))

                                        htaddPAF.Add("PAFinalMarkId", paFinalMarkId)
                                        htaddPAF.Add("Mark", getPercentages)
                                        htaddPAF.Add("MaxMark", rowgrd(0)("ConvertScore"))
                                        htaddPAF.Add("MarkInPer", convertationMarks)


                                        If rowdef.Count > 0 Then htaddPAF.Add("GradeId", rowdef(0)("GradeId"))
                                        saveRecords("USAPeriodicAssessmentFinalMarkDet", htaddPAF, , conSchool, tranObj)
                                        'assigning  for PAT, IAT, Separ, Internal Mark
                                        If checkPASS = True Then
                                            ' With promotion checking on, the converted score and
                                            ' its ConvertScore are kept per assessment type,
                                            ' matched against the gcnst assessment ids, for the
                                            ' PT, Internal and Separate fields later; any other
                                            ' assessment id only counts in the total.
                                            If tmpTerm.Rows(d)("AssessmentId") = gcnstPeriodicalTestId Then
                                                sumPAT = getPercentages
                                                percentPAT = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstNoteBookSubmissionId Then
                                                sumIAT = getPercentages
                                                percentIAT = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstSubjectEnrichmentActivityId Then
                                                sumSM = getPercentages
                                                percentSM = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstPenPaperTestId Then
                                                sumLATM = getPercentages
                                                percentLATM = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstMultipleAssessmentId Then
                                                sumBTM = getPercentages
                                                percentBTM = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstPortfolioId Then
                                                sumASM = getPercentages
                                                percentASM = rowgrd(0)("ConvertScore")
                                            End If
                                        End If
                                        ' Every assessment adds its converted score to the student
                                        ' total and its ConvertScore to the total maximum.
                                        sumAT = sumAT + getPercentages
                                        percentAT = percentAT + rowgrd(0)("ConvertScore")
                                    Else
                                        'inserting blank because no marks given
                                        htaddPAF = New Hashtable
                                        htaddPAF.Add("AssessmentId", tmpTerm.AsEnumerable()(d)("AssessmentId"))
                                        htaddPAF.Add("PAFinalMarkDetId", getNewId("PAFinalMarkDetId", "USAPeriodicAssessmentFinalMarkDet", conSchool, tranObj))

                                        htaddPAF.Add("PAFinalMarkId", paFinalMarkId)
                                        htaddPAF.Add("Mark", DBNull.Value)
                                        htaddPAF.Add("MaxMark", rowgrd(0)("ConvertScore"))
                                        htaddPAF.Add("MarkInPer", DBNull.Value)
                                        htaddPAF.Add("GradeId", DBNull.Value)

                                        saveRecords("USAPeriodicAssessmentFinalMarkDet", htaddPAF, , conSchool, tranObj)
                                        ' The ConvertScore still enters the total maximum although
                                        ' no score is added, so an assessment without marks lowers
                                        ' the total percentage just as a zero mark would.
                                        percentAT = percentAT + rowgrd(0)("ConvertScore")
                                        'checking whether PAT, IAT, Seaparate, Internal
                                        If checkPASS = True Then
                                            ' For promotion checking the missing component counts
                                            ' as 0 out of its ConvertScore, so its maximum is
                                            ' non-zero and the PT, Internal and Separate checks
                                            ' below treat it as present but below the minimum.
                                            If tmpTerm.Rows(d)("AssessmentId") = gcnstPeriodicalTestId Then
                                                sumPAT = 0
                                                percentPAT = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstNoteBookSubmissionId Then
                                                sumIAT = 0
                                                percentIAT = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstSubjectEnrichmentActivityId Then
                                                sumSM = 0
                                                percentSM = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstPenPaperTestId Then
                                                sumLATM = 0
                                                percentLATM = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstMultipleAssessmentId Then
                                                sumBTM = 0
                                                percentBTM = rowgrd(0)("ConvertScore")
                                            ElseIf tmpTerm.Rows(d)("AssessmentId") = gcnstPortfolioId Then
                                                sumASM = 0
                                                percentASM = rowgrd(0)("ConvertScore")
                                            End If
                                        End If
                                    End If

                                Next
                                'add in periodicalAssessments
                                sumAT = roundOption(sumAT)
                                ' The total percentage is the rounded total over the summed
                                ' ConvertScores, e.g. 55 of 80 gives 68.75 before ourRound;
                                ' gradeid is set only when a band matches and is reused below as
                                ' the passing grade for PT+Internal and Separate.
                                convertmarks = getPercent(sumAT, percentAT)
                                rowdef = dtGrade.Select("MinPercentage<=" & convertmarks & " AND MaxPercentage>=" & convertmarks)
                                htaddPAF = New Hashtable
                                htaddPAF.Add("TotalMark", sumAT)
                                htaddPAF.Add("TotalMaxMark", percentAT)
                                htaddPAF.Add("TotalMarkInPer", convertmarks)
                                If rowdef.Count > 0 Then
                                    gradeid = rowdef(0)("GradeId")
                                    htaddPAF.Add("TotalGradeId", rowdef(0)("GradeId"))
                                End If
                                ' New tabulation: PT comes from gcnstPenPaperTestId and Internal
                                ' sums gcnstPortfolioId, gcnstSubjectEnrichmentActivityId and
                                ' gcnstMultipleAssessmentId; the older layout further down takes
                                ' PT from gcnstPeriodicalTestId and Internal from
                                ' gcnstNoteBookSubmissionId plus gcnstSubjectEnrichmentActivityId.
                                If Me.newTabulation Then
                                    If checkPASS = True Then
                                        sumLATM = roundOption(sumLATM)
                                        ' A PT maximum of 0 means that assessment did not take
                                        ' part for this student's subject, so the PT fields are
                                        ' Null; otherwise the PT grade is looked up by band, and
                                        ' reading rowdef(0) requires the bands to cover every
                                        ' percentage that can occur.
                                        PTPercent = getPercent(sumLATM, percentLATM)
                                        'Getting PT percentages seperatly
                                        If percentLATM <> 0.0 Then
                                            htaddPAF.Add("PTMark", sumLATM)
                                            htaddPAF.Add("PTMaxMark", percentLATM)
                                            htaddPAF.Add("PTMarkInPer", PTPercent)
                                            rowdef = dtGrade.Select("MinPercentage<=" & PTPercent & " AND MaxPercentage>=" & PTPercent)
                                            htaddPAF.Add("PTGradeId", rowdef(0)("GradeId"))
                                        Else
                                            htaddPAF.Add("PTMark", DBNull.Value)
                                            htaddPAF.Add("PTMaxMark", DBNull.Value)
                                            htaddPAF.Add("PTMarkInPer", DBNull.Value)
                                            htaddPAF.Add("PTGradeId", DBNull.Value)
                                        End If
                                        'getting Internal percentage seperatly
                                        getPercentages = sumASM + sumSM + sumBTM
                                        ' Internal is the rounded sum of the three component
                                        ' scores over the sum of their ConvertScores, e.g. 8 + 7 +
                                        ' 9 = 24 out of 30 gives 80 percent; its grade is Null
                                        ' when none of the three took part.
                                        getPercentages = roundOption(getPercentages)
                                        IAtPercent = percentASM + percentSM + percentBTM
                                        InternalPercent = getPercent(getPercentages, IAtPercent)
                                        If IAtPercent <> 0.0 Then
                                            htaddPAF.Add("InternalMark", getPercentages)
                                            htaddPAF.Add("InternalMaxMark", IAtPercent)
                                            htaddPAF.Add("InternalMarkInPer", InternalPercent)
                                            rowdef = dtGrade.Select("MinPercentage<=" & InternalPercent & " AND MaxPercentage>=" & InternalPercent)
                                            htaddPAF.Add("InternalGradeId", rowdef(0)("GradeId"))
                                        Else
                                            htaddPAF.Add("InternalMark", DBNull.Value)
                                            htaddPAF.Add("InternalMaxMark", DBNull.Value)
                                            htaddPAF.Add("InternalMarkInPer", DBNull.Value)
                                            htaddPAF.Add("InternalGradeId", DBNull.Value)
                                        End If
                                        'Getting PT + Internal percentage Seperatly
                                        PTInternal = CDec(getParams("USA_INTERNAL_PROMOTION_MINPER", conReg))
                                        ' PTInternal holds the minimum percentage from the
                                        ' USA_INTERNAL_PROMOTION_MINPER parameter; rowdef now
                                        ' holds the lowest band, used as the failing grade in both
                                        ' checks below.
                                        rowdef = dtGrade.Select("MinPercentage =" & minPercent)
                                        ' PT+Internal grade: the overall total grade when PT and
                                        ' Internal both reach the minimum, else the lowest grade,
                                        ' and Null unless both took part; with a minimum of 33, PT
                                        ' 40 and Internal 30 give the lowest grade.
                                        If percentLATM <> 0.0 And IAtPercent <> 0.0 Then
                                            If PTPercent >= PTInternal And InternalPercent >= PTInternal Then
                                                htaddPAF.Add("PTInternalGradeId", gradeid)
                                            Else
                                                htaddPAF.Add("PTInternalGradeId", rowdef(0)("GradeId"))
                                            End If
                                        Else
                                            htaddPAF.Add("PTInternalGradeId", DBNull.Value)
                                        End If
                                        'Getting All the Seperate Minimum mark
                                        LBTMPercent = getPercent(roundOption(sumBTM), percentBTM)
                                        ' The Separate grade needs PT and each internal component
                                        ' at or above the minimum, each computed from its own
                                        ' rounded score; TotPercent, LASMPercent and LBTMPercent
                                        ' hold the gcnstPortfolioId,
                                        ' gcnstSubjectEnrichmentActivityId and
                                        ' gcnstMultipleAssessmentId percentages, and the grade is
                                        ' Null unless all four took part.
                                        TotPercent = getPercent(roundOption(sumASM), percentASM)
                                        LASMPercent = getPercent(roundOption(sumSM), percentSM)
                                        If percentLATM <> 0.0 And percentASM <> 0.0 And percentSM <> 0.0 And percentBTM <> 0.0 Then
                                            If PTPercent >= PTInternal And TotPercent >= PTInternal And LASMPercent >= PTInternal And LBTMPercent >= PTInternal Then
                                                htaddPAF.Add("SeparateGradeId", gradeid)
                                            Else
                                                htaddPAF.Add("SeparateGradeId", rowdef(0)("GradeId"))
                                            End If
                                        Else
                                            htaddPAF.Add("SeparateGradeId", DBNull.Value)
                                        End If
                                    Else
                                        ' Without promotion checking all ten PT, Internal,
                                        ' PT+Internal and Separate fields are written as Null, in
                                        ' this layout and the older one alike.
                                        htaddPAF.Add("PTMark", DBNull.Value)
                                        htaddPAF.Add("PTMaxMark", DBNull.Value)
                                        htaddPAF.Add("PTMarkInPer", DBNull.Value)
                                        htaddPAF.Add("PTGradeId", DBNull.Value)
                                        htaddPAF.Add("InternalMark", DBNull.Value)
                                        htaddPAF.Add("InternalMaxMark", DBNull.Value)
                                        htaddPAF.Add("InternalMarkInPer", DBNull.Value)
                                        htaddPAF.Add("InternalGradeId", DBNull.Value)
                                        htaddPAF.Add("PTInternalGradeId", DBNull.Value)
                                        htaddPAF.Add("SeparateGradeId", DBNull.Value)
                                    End If
                                Else
                                    ' Older layout, same steps as above with PT from
                                    ' gcnstPeriodicalTestId and Internal from
                                    ' gcnstNoteBookSubmissionId plus
                                    ' gcnstSubjectEnrichmentActivityId, using the same minimum
                                    ' parameter and the same lowest band as the failing grade.
                                    If checkPASS = True Then
                                        sumPAT = roundOption(sumPAT)
                                        PTPercent = getPercent(sumPAT, percentPAT)
                                        'Getting PT percentages
                                        If percentPAT <> 0 Then
                                            htaddPAF.Add("PTMark", sumPAT)
                                            htaddPAF.Add("PTMaxMark", percentPAT)
                                            htaddPAF.Add("PTMarkInPer", PTPercent)
                                            rowdef = dtGrade.Select("MinPercentage<=" & PTPercent & " AND MaxPercentage>=" & PTPercent)
                                            htaddPAF.Add("PTGradeId", rowdef(0)("GradeId"))
                                        Else
                                            htaddPAF.Add("PTMark", DBNull.Value)
                                            htaddPAF.Add("PTMaxMark", DBNull.Value)
                                            htaddPAF.Add("PTMarkInPer", DBNull.Value)
                                            htaddPAF.Add("PTGradeId", DBNull.Value)
                                        End If
                                        'Getting Internal percentages
                                        getPercentages = sumIAT + sumSM
                                        getPercentages = roundOption(getPercentages)
                                        IAtPercent = percentIAT + percentSM
                                        InternalPercent = getPercent(getPercentages, IAtPercent)
                                        If IAtPercent <> 0.0 Then
                                            htaddPAF.Add("InternalMark", getPercentages)
                                            htaddPAF.Add("InternalMaxMark", IAtPercent)
                                            htaddPAF.Add("InternalMarkInPer", InternalPercent)
                                            rowdef = dtGrade.Select("MinPercentage<=" & InternalPercent & " AND MaxPercentage>=" & InternalPercent)
                                            htaddPAF.Add("InternalGradeId", rowdef(0)("GradeId"))
                                        Else
                                            htaddPAF.Add("InternalMark", DBNull.Value)
                                            htaddPAF.Add("InternalMaxMark", DBNull.Value)
                                            htaddPAF.Add("InternalMarkInPer", DBNull.Value)
                                            htaddPAF.Add("InternalGradeId", DBNull.Value)
                                        End If
                                        'Getting PT + Internal percentages
                                        PTInternal = getParams("USA_INTERNAL_PROMOTION_MINPER", conReg)
                                        rowdef = dtGrade.Select("MinPercentage =" & minPercent)

                                        If percentPAT <> 0.0 And IAtPercent <> 0.0 Then
                                            If PTPercent >= PTInternal And InternalPercent >= PTInternal Then
                                                htaddPAF.Add("PTInternalGradeId", gradeid)
                                            Else
                                                htaddPAF.Add("PTInternalGradeId", rowdef(0)("GradeId"))
                                            End If
                                        Else
                                            htaddPAF.Add("PTInternalGradeId", DBNull.Value)
                                        End If
                                        'Getting Minimum percentages
                                        SMPercent = getPercent(roundOption(sumIAT), percentIAT)
                                        ASMPercent = getPercent(roundOption(sumSM), percentSM)

                                        ' Here SMPercent holds the gcnstNoteBookSubmissionId
                                        ' percentage and ASMPercent the
                                        ' gcnstSubjectEnrichmentActivityId one; the Separate grade
                                        ' needs PT and both of these at or above the minimum and
                                        ' is Null unless all three took part.
                                        If percentPAT <> 0.0 And percentIAT <> 0.0 And percentSM <> 0.0 Then
                                            If PTPercent >= PTInternal And SMPercent >= PTInternal And ASMPercent >= PTInternal Then
                                                htaddPAF.Add("SeparateGradeId", gradeid)
                                            Else
                                                htaddPAF.Add("SeparateGradeId", rowdef(0)("GradeId"))
                                            End If
                                        Else
                                            htaddPAF.Add("SeparateGradeId", DBNull.Value)
                                        End If
                                    Else
                                        htaddPAF.Add("PTMark", DBNull.Value)
                                        htaddPAF.Add("PTMaxMark", DBNull.Value)
                                        htaddPAF.Add("PTMarkInPer", DBNull.Value)
                                        htaddPAF.Add("PTGradeId", DBNull.Value)
                                        htaddPAF.Add("InternalMark", DBNull.Value)
                                        htaddPAF.Add("InternalMaxMark", DBNull.Value)
                                        htaddPAF.Add("InternalMarkInPer", DBNull.Value)
                                        htaddPAF.Add("InternalGradeId", DBNull.Value)
                                        htaddPAF.Add("PTInternalGradeId", DBNull.Value)
                                        htaddPAF.Add("SeparateGradeId", DBNull.Value)
                                    End If
                                End If

                                ' Second write of the student's mark row, given its PAFinalMarkId
                                ' as condition, storing the totals and promotion fields gathered
                                ' in htaddPAF; progress then advances by the student's row count,
                                ' the same unit that totStudCnt counts.
                                saveRecords("USAPeriodicAssessmentFinalMark", htaddPAF, "PAFinalMarkId=" & paFinalMarkId, conSchool, tranObj)
                                curStudCnt = curStudCnt + tmpStd.Rows.Count
                                setProgressBar(totStudCnt, curStudCnt)
                            End If
                        Next
                        ' Runs once per subject that had marks, after all of that subject's
                        ' students are written.
                        completeSubject(subjectId(j), tranObj)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stores the rounding choice as 0, 1 or 2, the codes setFormat reads back on the next refresh;
    ''' btnGenerate_Click calls this only after a successful commit, so a failed generation leaves
    ''' the stored choice unchanged.
    ''' </summary>
    Private Sub saveSettings()
        If Me.rbRoundZero.Checked Then
            SaveFormSettings(Me.Name, "ROUNDING-FORMAT-METHOD", 0, conReg)
        ElseIf Me.rbRoundOne.Checked Then
            SaveFormSettings(Me.Name, "ROUNDING-FORMAT-METHOD", 1, conReg)
        Else
            SaveFormSettings(Me.Name, "ROUNDING-FORMAT-METHOD", 2, conReg)
        End If
    End Sub
#End Region

#Region "Delete Convert Marks"
    ''' <summary>
    ''' Deletes converted marks of the chosen subject or of all subjects in the selected term and
    ''' periodic assessment, child tables first: the detail and mark deletes find their rows by
    ''' joining up to USAPeriodicAssessmentFinal, so the header rows must still exist while they
    ''' run. condition opens a parenthesis that the final )) of each statement closes.
    ''' </summary>
    Private Sub deleteConvertMarks(ByVal tranObj As OleDbTransaction)
        Dim cmd As New OleDbCommand
        Dim sqlStr As String
        Dim selectSubject As String = String.Empty
        Dim condition As String
        ' The all-subjects list is built as in GenerateConvertedMarks, from column 0 of every item
        ' except -9999.
        If Me.cboSubject.SelectedValue = -9999 Then
            For i As Integer = 0 To Me.cboSubject.Items.Count - 1
                If Me.cboSubject.Items(i)(0) <> -9999 Then
                    selectSubject = selectSubject & Me.cboSubject.Items(i)(0) & ","
                End If
            Next
            selectSubject = selectSubject.TrimEnd(",")
            condition = " WHERE (CourseSubjectId IN (" & selectSubject & ")"
        Else
            condition = " WHERE (CourseSubjectId=" & Me.cboSubject.SelectedValue
        End If
        sqlStr = "DELETE USAPeriodicAssessmentFinalMarkDet.*  From USAPeriodicAssessmentFinal INNER Join (USAPeriodicAssessmentFinalMark INNER Join " & _
                 " USAPeriodicAssessmentFinalMarkDet On USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId " & condition & " And ((USAPeriodicAssessmentFinal.TermId) =" & Me.cboTerm.SelectedValue & ") And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) =" & Me.cboPeriodicaAssessment.SelectedValue & ")) "
        cmd = New OleDbCommand(sqlStr, conSchool, tranObj)
        cmd.ExecuteNonQuery()
        sqlStr = "DELETE USAPeriodicAssessmentFinalMark.*  From USAPeriodicAssessmentFinal INNER Join USAPeriodicAssessmentFinalMark On USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId " & condition & " And ((USAPeriodicAssessmentFinal.TermId) =" & Me.cboTerm.SelectedValue & ") And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) =" & Me.cboPeriodicaAssessment.SelectedValue & ")) "
        cmd = New OleDbCommand(sqlStr, conSchool, tranObj)
        cmd.ExecuteNonQuery()
        sqlStr = " DELETE USAPeriodicAssessmentFinal.* From USAPeriodicAssessmentFinal " & condition & " And ((USAPeriodicAssessmentFinal.TermId) =" & Me.cboTerm.SelectedValue & ") And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) =" & Me.cboPeriodicaAssessment.SelectedValue & "))"
        cmd = New OleDbCommand(sqlStr, conSchool, tranObj)
        cmd.ExecuteNonQuery()
    End Sub
#End Region

#Region "Check Upto UsedCourse"
    ''' <summary>
    ''' Sets newTabulation only when gAcademicYearDesc is at or past gls2019TabulationMethd: True
    ''' when the selected course has a row in USATabulationMethod, since ExecuteScalar gives Nothing
    ''' when it has none, else False. For earlier years the flag keeps its previous value.
    ''' </summary>
    Private Sub newTabulationUsedCourses()
        If gAcademicYearDesc >= gls2019TabulationMethd Then
            Dim cmd As New OleDbCommand
            Dim str As String
            str = "SELECT 1 FROM USATabulationMethod WHERE CourseId=" & Me.CboCourse.SelectedValue
            cmd = New OleDbCommand(str, conSchool)

            If cmd.ExecuteScalar() IsNot Nothing Then
                newTabulation = True
            Else
                newTabulation = False
            End If
        End If
    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' init already applies the permission and report link checks, and they are applied again here;
    ''' any error during load is reported through errorTrap rather than stopping the form.
    ''' </summary>
    Private Sub frmPeriodicalAssessmentConversion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            init()
            Me.btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            Me.btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)

            If MainMenu.mainMenuflagPac Then
                Me.lnkReport.Enabled = False
            Else
                Me.lnkReport.Enabled = True
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Cascades only when the section combo is the active control, so changes made while another
    ''' control has focus refill nothing. Children are refilled in dependency order: course first,
    ''' then term and periodic assessment from the new course, then subjects.
    ''' </summary>
    Private Sub cboSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboSection" Then
                If Me.cboSection.SelectedValue = Nothing Then Exit Sub
                fillCourse()
                fillTerm()
                fillPeriodicalAssessment()
                fillSubject()
                Me.cboSection.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' After a user change of course the term, periodic assessment and subject lists are rebuilt
    ''' and newTabulation is recomputed for the new course; this handler is the only caller of
    ''' newTabulationUsedCourses.
    ''' </summary>
    Private Sub CboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboCourse.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "CboCourse" Then
                If Me.CboCourse.SelectedValue = Nothing Then Exit Sub
                fillTerm()
                fillPeriodicalAssessment()
                fillSubject()
                newTabulationUsedCourses()
                Me.CboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A new term only changes the periodic assessments offered; subjects depend on the course
    ''' alone and are left as they are.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name = "cboTerm" Then
                If Me.cboTerm.SelectedValue = Nothing Then Exit Sub
                fillPeriodicalAssessment()
                Me.cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a periodic assessment only keeps focus on its combo; nothing is refilled, and the
    ''' subject handler below does the same.
    ''' </summary>
    Private Sub cboPeriodicaAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPeriodicaAssessment.SelectedIndexChanged
        Try
            Me.cboPeriodicaAssessment.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            Me.cboSubject.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus along the same chain the selections follow: section, course, term,
    ''' periodic assessment, subject and then the Generate button.
    ''' </summary>
    Private Sub cboSection_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSection.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.CboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub CboCourse_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboPeriodicaAssessment.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboPeriodicaAssessment_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboPeriodicaAssessment.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSubject_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Me.btnGenerate.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Refresh reruns refreshForm, so all combos are reloaded and the rounding buttons return to
    ''' the stored setting, dropping any radio change not yet saved by a generate.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            refreshForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Validation, including the rank queries, runs before the transaction starts; every write of
    ''' GenerateConvertedMarks shares tranObj, so a failure anywhere rolls the whole run back.
    ''' isTrans is True only while a transaction is open, so the Catch rolls back only then and
    ''' never after Commit.
    ''' </summary>
    Private Sub btnGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerate.Click
        Dim tranObj As OleDbTransaction
        Dim isTrans As Boolean = False
        Try
            If Not isValidGenerate() Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            tranObj = conSchool.BeginTransaction
            isTrans = True
            GenerateConvertedMarks(tranObj)
            ' The bar is forced to 100 and then hidden together with the subject label before the
            ' commit.
            Me.pbPeriodicalAssessment.Value = 100
            Me.lblpbPercent.Text = "100%"
            uVisibleControls(False, Me.pbPeriodicalAssessment, Me.lblpbPercent, Me.lblpbSubject)
            tranObj.Commit()
            isTrans = False
            saveSettings()
            ' flag is 1 when nothing was generated; the no-data message has already been shown, so
            ' the success message is skipped.
            If flag = 0 Then
                uMsgI("Generated Successfully")
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            uVisibleControls(False, Me.pbPeriodicalAssessment, Me.lblpbPercent, Me.lblpbSubject)
            If isTrans Then
                tranObj.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Passes the current course, term, periodic assessment and subject values to the report form
    ''' through its cId, tId, pId and sId fields, sets otherForm and shows it as an MDI child of
    ''' MainMenu.
    ''' </summary>
    Private Sub lnkReport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkReport.LinkClicked
        Try
            frmPeriodicalAssessmentRpt.cId = Me.CboCourse.SelectedValue
            frmPeriodicalAssessmentRpt.tId = Me.cboTerm.SelectedValue
            frmPeriodicalAssessmentRpt.pId = Me.cboPeriodicaAssessment.SelectedValue
            frmPeriodicalAssessmentRpt.sId = Me.cboSubject.SelectedValue
            frmPeriodicalAssessmentRpt.otherForm = True
            frmPeriodicalAssessmentRpt.MdiParent = MainMenu
            frmPeriodicalAssessmentRpt.Show()
            frmPeriodicalAssessmentRpt.BringToFront()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' User-side mirror of setFormat: when this button becomes checked the other two are cleared
    ''' and it alone is drawn bold. The handler also fires when the button is unchecked, and then
    ''' the Checked test makes it do nothing.
    ''' </summary>
    Private Sub rbRoundZero_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRoundZero.CheckedChanged
        Try
            If Me.rbRoundZero.Checked Then
                Me.rbRoundZero.Checked = True
                Me.rbRoundOne.Checked = False
                Me.rbRoundTwo.Checked = False
                Me.rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
                Me.rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                Me.rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the one-decimal option, which bolds only rbRoundOne.
    ''' </summary>
    Private Sub rbRoundOne_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRoundOne.CheckedChanged
        Try
            If Me.rbRoundOne.Checked Then
                Me.rbRoundOne.Checked = True
                Me.rbRoundZero.Checked = False
                Me.rbRoundTwo.Checked = False
                Me.rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                Me.rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                Me.rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the two-decimal option, which bolds only rbRoundTwo.
    ''' </summary>
    Private Sub rbRoundTwo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbRoundTwo.CheckedChanged
        Try
            If Me.rbRoundTwo.Checked Then
                Me.rbRoundTwo.Checked = True
                Me.rbRoundOne.Checked = False
                Me.rbRoundZero.Checked = False
                Me.rbRoundOne.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                Me.rbRoundZero.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
                Me.rbRoundTwo.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Delete validates, including the existence and rank checks, asks for confirmation, then runs
    ''' all three deletes in one transaction, so either all three tables are cleared for the
    ''' selection or none of them is.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDbTransaction
        Dim isTrans As Boolean = False
        Try
            If Not isValidDelete() Then Exit Sub
            ' Nothing is deleted unless the user confirms the prompt.
            If uMsgBoxDelete(cnstFormCaption, " Periodic Assessment Conversion") = False Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            tranObj = conSchool.BeginTransaction
            isTrans = True
            deleteConvertMarks(tranObj)
            tranObj.Commit()
            isTrans = False
            uMsgI("Deleted Succesfully")

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            If isTrans Then
                tranObj.Rollback()
            End If
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region
End Class
