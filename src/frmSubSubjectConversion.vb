' Converts sub-subject marks for a chosen course, division, subject, assessment type, term and
' trial into trial marks, and can delete those converted marks again. The combos fill in cascade:
' course first, then division and subject, then assessment type, term and trial, and each query is
' narrowed by the choices above it. Generate and Delete validate the selection and refuse when
' rank lists already exist. Each then opens one transaction on conSchool and passes it through
' every read and write, so a failure rolls everything back. For each division and subject pair,
' each student's present sub-subject marks are summed into USATrialMarkEntryDet with a percentage
' and a grade. Dependent periodic and final results are cleared first by delConversionChecking and
' then deleteConversion, which share the PexistConvert, TexistConvert and PValues fields.
Imports System.Data.OleDb
Imports System.Math

Public Class frmSubSubjectConversion
    ''' <summary>
    ''' Caption key passed to isActionAvailable to set the Generate and Delete buttons, and to
    ''' uMsgBoxDelete for the delete confirmation.
    ''' </summary>
    Private cnstFormCaption As String = "Sub Subject Conversion"
    ''' <summary>
    ''' Result flag the button handlers read after commit. Both passes reset it to 0 at the start.
    ''' GenerateConvertedMarks sets it to 1 when any student had sub-subject rows, and
    ''' deleteConvertMarks sets it to 1 when any converted detail row was found.
    ''' </summary>
    Private flagGenerate As Integer = 0
    ''' <summary>
    ''' Column-to-value map. Each save helper replaces it with a new Hashtable before filling it, so
    ''' no column from an earlier save reaches saveRecords.
    ''' </summary>
    Private ht As New Hashtable
    ''' <summary>
    ''' Command object replaced for each scalar or non-query statement; when a transaction is given,
    ''' it is passed to the constructor so the statement runs inside it.
    ''' </summary>
    Dim cmd As New OleDbCommand
    ''' <summary>
    ''' Shared query text. deleteConvertMarks and delConversionChecking declare their own local
    ''' strQry, which hides this field inside those methods.
    ''' </summary>
    Dim strQry As String
    ''' <summary>
    ''' Written by delConversionChecking and read by deleteConversion, so that call order is
    ''' required. PexistConvert marks periodic-assessment finals found for the matched periodic
    ''' assessments. TexistConvert marks a final setting plus final term rows found for the course
    ''' and term.
    ''' </summary>
    Dim PexistConvert, TexistConvert As Boolean
    ''' <summary>
    ''' Comma-separated PeriodicAssessmentId list built by delConversionChecking and spliced into
    ''' the IN clause of the periodic query in deleteConversion.
    ''' </summary>
    Dim PValues As String

    ''' <summary>
    ''' Runs once from the Load handler: icon setup, then the combo and control reset.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Brings the form back to its starting state and is also called by the Refresh button. The
    ''' progress bar and its label stay hidden until a pass reaches a division with students.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        ' The date defaults to gTranDate; saveTrialMarkentryBy stores it as the EntryDate of the
        ' entry-by rows written during generation.
        dtpDate.Value = gTranDate
        flagGenerate = 0
        uVisibleControls(False, pbSubSubjectConversion, lblpbPercent)
        ' Button availability follows the user's save and delete rights for this form's caption.
        btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
    End Sub

    ''' <summary>
    ''' Fills run in dependency order because each one reads the SelectedValue of combos filled
    ''' earlier. Division and subject read course, assessment type reads subject and course, term
    ''' reads assessment type, and trial reads term.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillSubSubject()
        fillAssessmentType()
        fillTerm()
        fillTrial()
    End Sub

    Private Sub fillCourse()
        ' The old binding is detached before the list is rebound for the current course.
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' With no course value (Nothing or -99999), the 1=2 condition binds an empty list that
        ' still has the expected columns. Otherwise only the selected course's divisions are
        ' listed, ordered by SlOrder.
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder")
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        End If
    End Sub

    ''' <summary>
    ''' Lists course subjects that have sub-subject trials, plus a leading 'All' row.
    ''' </summary>
    Private Sub fillSubSubject()
        Dim dtSubSubject As DataTable
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()

        ' A course value of -99999 binds an empty list. Any other value needs a custom query,
        ' because the list pairs subject names with CourseSubjectId rather than SubjectId.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ' DISTINCT pairs each subject name with its CourseSubjectId (aliased Id) through the
            ' assessment, trial and sub-subject trial joins, so a subject appears only if it has
            ' at least one sub-subject trial in the course.
            strQry = "SELECT DISTINCT USASubjectMaster.SubjectName AS DDD, USACourseSubSubjectTrial.CourseSubjectId as Id, USACourseSubject.SlOrder
                        FROM USACoursePart INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))"
            dtSubSubject = getDataTable(strQry, conSchool)
            ' Sorting through the DefaultView and copying back with ToTable gives rows physically
            ' in SlOrder, so the row inserted next at index 0 stays first.
            dtSubSubject.DefaultView.Sort = "SlOrder ASC"
            dtSubSubject = dtSubSubject.DefaultView.ToTable

            Dim drSubSubject As DataRow
            ' Adds the 'All' row with Id -9999. Later fills drop the subject filter for it, and
            ' both passes expand it to every other Id in the list. Column 0 is DDD and column 1 is
            ' Id, which is why the passes read Items(i)(1).
            drSubSubject = dtSubSubject.NewRow
            drSubSubject(1) = -9999
            drSubSubject(0) = "All"
            dtSubSubject.Rows.InsertAt(drSubSubject, 0)

            cboSubject.DataSource = dtSubSubject
            cboSubject.ValueMember = "Id"
            cboSubject.DisplayMember = "DDD"
        End If
    End Sub

    ''' <summary>
    ''' Lists assessment types used by sub-subject trials of the course, optionally limited to one
    ''' subject.
    ''' </summary>
    Private Sub fillAssessmentType()
        Dim strCril As String = " 1=1 "
        cboAssessmentType.DataSource = Nothing
        cboAssessmentType.Items.Clear()
        ' A subject value of -99999 gives an empty list. For -9999 ('All') the criterion stays '
        ' 1=1 ', so assessments of every subject in the course appear. Any other value restricts
        ' to that CourseSubjectId.
        If cboSubject.SelectedValue <> -99999 Then
            If cboSubject.SelectedValue <> -9999 Then
                strCril = strCril & " And ((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ")"
            End If
            ' The DISTINCT prefix on the value column keeps each assessment to one entry, although
            ' the joins repeat it for every trial and sub-subject trial.
            ucboFillBySort("Distinct USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId
                              WHERE ( " & strCril & "AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", cboAssessmentType, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessmentType, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If

    End Sub

    Private Sub fillTerm()
        Dim strCril As String = " 1=1 "
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        ' Terms are narrowed by the chosen assessment type and course, and by the subject unless
        ' 'All' (-9999) is chosen; they are ordered by TermOrder. An assessment value of -99999
        ' gives an empty list.
        If cboAssessmentType.SelectedValue <> -99999 Then
            If cboSubject.SelectedValue <> -9999 Then
                strCril = strCril & " And ((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ")"
            End If
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId
                            WHERE (" & strCril & " AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessmentType.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder")
        End If
    End Sub

    Private Sub fillTrial()
        Dim strCril As String = " 1=1 "
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()

        ' A term value of -99999 empties the list. Otherwise trials are filtered by every choice
        ' above: subject (unless -9999), assessment type, course and term. Ids come from
        ' USACourseSubjectTrial and names from USATrialMaster.
        If cboTerm.SelectedValue = -99999 Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            If cboSubject.SelectedValue <> -9999 Then
                strCril = strCril & " And ((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & ")"
            End If
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "TrialName", " USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                            WHERE (" & strCril & " AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessmentType.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        End If
    End Sub

    ''' <summary>
    ''' Checks course, assessment type, term and trial in that order. It stops at the first -99999
    ''' with a message and moves focus to that combo; division and subject are not checked. isDelete
    ''' 0 (generate) and 1 (delete) then both refuse when a rank list exists, differing only in
    ''' wording, and any other isDelete passes.
    ''' </summary>
    Private Function isValidGenerate(Optional ByVal isDelete As Integer = 0) As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE(" Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboAssessmentType.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessmentType.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        ElseIf isDelete = 0 Then
            If IsRankGeneratedSave() Then
                btnGenerate.Focus()
                Return False
            Else
                Return True
            End If
        ElseIf isDelete = 1 Then
            If IsRankGeneratedSave(1) Then
                btnGenerate.Focus()
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Tries the trial, periodic and term rank checks in that order and reports only the first one
    ''' found, worded for generate or delete by isDelete. Returning True blocks the action.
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
    ''' A trial rank list counts only if it matches course, term and trial and has detail rows for
    ''' course subjects whose course part has PartId 1.
    ''' </summary>
    Private Function IsAssessmentRankSave() As Boolean
        Dim dtAssRank As New DataTable
        dtAssRank = getDataTable("SELECT USATrialRankList.RankListId, USATrialRankListDet.RankListDetId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId
                        WHERE (((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool)
        If dtAssRank.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Periodic rank lists are matched on course and term only, not trial, so any periodic ranking
    ''' for the term blocks every trial in that term.
    ''' </summary>
    Private Function IsPeriodicRankSave() As Boolean
        Dim dtPeriodicRank As New DataTable
        dtPeriodicRank = getDataTable("SELECT USAPeriodicRankList.RankListId, USAPeriodicRankListDet.RankListDetId, USAPeriodicRankList.CourseId, USAPeriodicRankList.TermId, USACoursePart.PartId
                        FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool)
        If dtPeriodicRank.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same course-and-term match as the periodic check, run against the term rank tables.
    ''' </summary>
    Private Function IsTermRankSave() As Boolean
        Dim dtTermRank As New DataTable
        dtTermRank = getDataTable("SELECT USATermRankList.RankListId, USATermRankListDet.RankListDetId, USATermRankList.CourseId, USATermRankList.TermId, USACoursePart.PartId
                        FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId
                        WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=1))", conSchool)
        If dtTermRank.Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs inside the caller's transaction, or without one when tranObj is Nothing. Divisions form
    ''' the outer loop and course subjects the inner loop. For each pair it finds the
    ''' CourseSubjectTrialId for the chosen trial, assessment type and term, loads that division's
    ''' sub-subject marks and clears dependent finals. It then writes or updates one converted
    ''' detail row per student with marks, and deletes the converted row of each student without
    ''' any.
    ''' </summary>
    Private Sub GenerateConvertedMarks(ByVal tranObj As OleDb.OleDbTransaction)

        Dim dblIncPbSize As Decimal = 0.0
        Dim dblpbValue As Decimal = 0.0
        Dim intpbProgress As Integer = 0
        Dim dtStudents As New DataTable
        Dim dtSubSubjectTrialMarkEntry As New DataTable
        Dim dtDivision As New DataTable
        Dim dsCourseSubjectId As New DataTable
        Dim SubSubjectTrialEntryByIdOld As Integer = -1
        Dim trialEntryId As Integer = -1
        Dim trialEntryById As Integer = -1
        Dim trialEntryDetId As Integer = -1

        ' Assigning Nothing to a Decimal yields 0, so the sum starts from zero.
        Dim SubSubjectMarkSum As Decimal = Nothing
        Dim absentCount As Integer = 0
        Dim SubjectValues As String = String.Empty
        Dim DivisionValues As String = String.Empty

        ' Reset so the caller can tell afterwards whether any student had sub-subject marks.
        flagGenerate = 0
        lblpbPercent.Text = "0%"
        pbSubSubjectConversion.Minimum = 0
        pbSubSubjectConversion.Maximum = 100

        ' For 'All' (-9999) the list is rebuilt from every subject item except the All row,
        ' reading column 1 (Id). For example, items All, 12 and 15 give '12,15'. Otherwise the
        ' single selected value is used.
        If cboSubject.SelectedValue = -9999 Then
            For i As Integer = 0 To cboSubject.Items.Count - 1
                If cboSubject.Items(i)(1) <> -9999 Then
                    SubjectValues &= cboSubject.Items(i)(1) & ","
                End If
            Next
            SubjectValues = SubjectValues.TrimEnd(",")
        Else
            SubjectValues = cboSubject.SelectedValue
        End If

        ' The comma list is split into a one-column table so the inner loop can index subjects by
        ' position; an empty list leaves the table without rows, so the subject loop does not run.
        If SubjectValues <> "" Then
            Dim ColArr As String
            ColArr = SubjectValues.ToString()
            Dim stlst() As String = ColArr.Split(",")
            dsCourseSubjectId.Columns.Add("CourseSubjectId")
            For Each s As String In stlst
                dsCourseSubjectId.Rows.Add(s)
            Next
        End If

        ' Same expansion for divisions, reading column 0 of each item, so a -9999 selection covers
        ' every listed division except that item.
        If cboDivision.SelectedValue = -9999 Then
            For i As Integer = 0 To cboDivision.Items.Count - 1
                If cboDivision.Items(i)(0) <> -9999 Then
                    DivisionValues &= cboDivision.Items(i)(0) & ","
                End If
            Next
            DivisionValues = DivisionValues.TrimEnd(",")
        Else
            DivisionValues = cboDivision.SelectedValue
        End If

        If DivisionValues <> "" Then
            Dim ColArr As String
            ColArr = DivisionValues.ToString()
            Dim stlst() As String = ColArr.Split(",")
            dtDivision.Columns.Add("DivisionId")
            For Each s As String In stlst
                dtDivision.Rows.Add(s)
            Next
        End If

        ' Each division and subject pair advances the bar by an equal share. For example, 2
        ' divisions and 3 subjects give 100/6, about 16.67 per step, shown as 17, 33, 50, 67, 83
        ' and finally 100.
        dblIncPbSize = 100 / (dtDivision.Rows.Count * dsCourseSubjectId.Rows.Count)

        For ih As Integer = 0 To dtDivision.Rows.Count - 1

            ' Students of the course and division, ordered by ClassNo and Name. A division without
            ' students is skipped entirely, including its progress steps.
            strQry = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID=" & dtDivision.Rows(ih)("DivisionID")
            strQry = strQry & " ORDER BY ClassNo,Name "
            If tranObj Is Nothing Then
                dtStudents = getDataTable(strQry, conSchool)
            Else
                dtStudents = getDataTable(strQry, conSchool, tranObj)
            End If

            If dtStudents.Rows.Count > 0 Then

                ' The bar becomes visible only when a division with students is reached.
                uVisibleControls(True, pbSubSubjectConversion, lblpbPercent)
                For ij As Integer = 0 To dsCourseSubjectId.Rows.Count - 1

                    dblpbValue += dblIncPbSize
                    intpbProgress = CInt(dblpbValue)
                    ' Totals at or above 100 are clamped to 100, so the bar is never set beyond
                    ' its Maximum.
                    If dblpbValue < 100.0 Then
                        pbSubSubjectConversion.Value = intpbProgress
                        lblpbPercent.Text = intpbProgress & "%"

                    Else
                        pbSubSubjectConversion.Value = 100
                        lblpbPercent.Text = "100%"
                    End If

                    ' Reset so the previous subject's id is not reused when this subject has no
                    ' matching trial.
                    trialEntryId = -1

                    ' Finds the CourseSubjectTrialId of this subject for the selected trial,
                    ' assessment type and term. When none matches, ExecuteScalar returns Nothing
                    ' and the subject is skipped for this division.
                    strQry = "SELECT Distinct  USACourseSubSubjectTrial.CourseSubjectTrialId
                            FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                            WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & dsCourseSubjectId.Rows(ij)("CourseSubjectId") & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessmentType.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))"
                    If tranObj Is Nothing Then
                        cmd = New OleDb.OleDbCommand(strQry, conSchool)
                    Else
                        cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                    End If

                    If cmd.ExecuteScalar IsNot Nothing Then
                        trialEntryId = cmd.ExecuteScalar
                        ' Loads every sub-subject mark row for this division, term,
                        ' CourseSubjectTrialId and subject. There is one row per sub-subject entry
                        ' and student, carrying Mark, Attendance and the CourseSubjectAssessmentId
                        ' used for the finals check.
                        strQry = "SELECT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId, USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId, USASubSubjectTrialEntryBy.SubSubjectTrialEntryById, USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubSubjectTrialMarkEntryDet.Mark, USASubSubjectTrialMarkEntryDet.Attendance,USACourseSubjectTrial.CourseSubjectAssessmentId
                                  FROM USACourseSubjectTrial INNER JOIN ((USACourseSubSubjectTrial INNER JOIN (USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId 
                                  WHERE (((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & dtDivision.Rows(ih)("DivisionID") & ") AND ((USACourseSubSubjectTrial.CourseSubjectTrialId)=" & trialEntryId & ") AND ((USACourseSubSubjectTrial.CourseSubjectId)=" & dsCourseSubjectId.Rows(ij)("CourseSubjectId") & "))"

                        If tranObj Is Nothing Then
                            dtSubSubjectTrialMarkEntry = getDataTable(strQry, conSchool)
                        Else
                            dtSubSubjectTrialMarkEntry = getDataTable(strQry, conSchool, tranObj)
                        End If

                        If dtSubSubjectTrialMarkEntry.Rows.Count > 0 Then

                            ' Before marks are written, finals built on this assessment, trial and
                            ' term are removed. delConversionChecking returns True in every case,
                            ' so deleteConversion always follows, and the flags it set decide what
                            ' is deleted. This runs once per division and subject that has
                            ' entries.
                            If delConversionChecking(tranObj, dtSubSubjectTrialMarkEntry.Rows(0)("CourseSubjectAssessmentId")) Then
                                deleteConversion(tranObj)
                            End If


                            For iE As Integer = 0 To dtStudents.Rows.Count - 1

                                ' Accumulators restart for every student.
                                SubSubjectMarkSum = Nothing
                                absentCount = 0
                                SubSubjectTrialEntryByIdOld = -1
                                trialEntryById = -1
                                trialEntryDetId = -1

                                ' Narrows the loaded marks to this student; AdmissionNo is
                                ' concatenated without quotes, so the filter compares it as a
                                ' number.
                                Dim selectRows() As DataRow = dtSubSubjectTrialMarkEntry.Select("AdmissionNo = " & dtStudents.Rows(iE)("AdmissionNo"))

                                ' A student with sub-subject rows gets a converted detail row; a
                                ' student without them goes to the else branch, which deletes any
                                ' earlier converted row.
                                If selectRows.Count > 0 Then

                                    flagGenerate = 1

                                    ' Rows whose Attendance is not 'P' only count as absences, and
                                    ' present rows add their Mark. For example, 18 (P), 22 (P) and
                                    ' one 'A' give absentCount 1 and a sum of 40.
                                    For [iF] As Integer = 0 To selectRows.Count - 1

                                        If selectRows([iF])("Attendance") <> "P" Then
                                            absentCount += 1
                                        Else
                                            SubSubjectMarkSum += selectRows([iF])("Mark")
                                        End If

                                    Next

                                    ' The USATrialMarkEntry header is found by
                                    ' CourseSubjectTrialId and term only, so all divisions share
                                    ' one header. The first student to reach this point creates it
                                    ' with a new id. From here SubSubjectTrialEntryByIdOld holds
                                    ' that header's TrialEntryId.
                                    strQry = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry
                                                       WHERE (((USATrialMarkEntry.CourseSubjectTrialId)=" & trialEntryId & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & "))"
                                    If tranObj Is Nothing Then
                                        cmd = New OleDb.OleDbCommand(strQry, conSchool)
                                    Else
                                        cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                                    End If

                                    If cmd.ExecuteScalar IsNot Nothing Then
                                        SubSubjectTrialEntryByIdOld = cmd.ExecuteScalar
                                    Else
                                        SubSubjectTrialEntryByIdOld = getNewId("TrialEntryId", "USATrialMarkEntry", conSchool, tranObj)
                                        saveTrialMarkEntry(SubSubjectTrialEntryByIdOld, trialEntryId, dsCourseSubjectId.Rows(ij)("CourseSubjectId"), tranObj)
                                    End If

                                    ' One USATrialEntryBy row per header and division, with a null
                                    ' SubjectId. An existing row is rewritten with the current
                                    ' user and date; otherwise a new id is taken and the row is
                                    ' added.
                                    strQry = "SELECT USATrialEntryBy.TrialEntryById FROM USATrialEntryBy
                                                     WHERE (((USATrialEntryBy.TrialEntryId)=" & SubSubjectTrialEntryByIdOld & ") AND ((USATrialEntryBy.DivisionId)=" & dtDivision.Rows(ih)("DivisionID") & ") AND (USATrialEntryBy.SubjectId IS NULL))"
                                    If tranObj Is Nothing Then
                                        cmd = New OleDb.OleDbCommand(strQry, conSchool)
                                    Else
                                        cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                                    End If

                                    If cmd.ExecuteScalar IsNot Nothing Then
                                        trialEntryById = cmd.ExecuteScalar
                                        saveTrialMarkentryBy(True, SubSubjectTrialEntryByIdOld, trialEntryById, dtDivision.Rows(ih)("DivisionID"), tranObj)
                                    Else
                                        trialEntryById = getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj)
                                        saveTrialMarkentryBy(False, SubSubjectTrialEntryByIdOld, trialEntryById, dtDivision.Rows(ih)("DivisionID"), tranObj)
                                    End If

                                    ' When every row for the student is absent (absentCount equals
                                    ' the row count), the detail is saved as 'A' with no mark.
                                    ' Otherwise it is saved as 'P' with the sum of present marks,
                                    ' so one present sub-subject makes the student present.
                                    If absentCount = selectRows.Count Then

                                        ' The existing converted row is matched by
                                        ' CourseSubjectTrialId and AdmissionNo across headers. If
                                        ' one is found it is rewritten by its TrialEntryDetId;
                                        ' otherwise a new TrialEntryDetId is allocated.
                                        strQry = "SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId  Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & trialEntryId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & dtStudents.Rows(iE)("AdmissionNo") & " )) "

                                        If tranObj Is Nothing Then
                                            cmd = New OleDb.OleDbCommand(strQry, conSchool)
                                        Else
                                            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                                        End If

                                        If cmd.ExecuteScalar IsNot Nothing Then
                                            trialEntryDetId = cmd.ExecuteScalar
                                            saveTrialMarkEntryDet(True, trialEntryId, trialEntryDetId, SubSubjectTrialEntryByIdOld, dtStudents.Rows(iE)("AdmissionNo"), "A", tranObj)
                                        Else
                                            trialEntryDetId = getNewId("TrialEntryDetId", "USATrialMarkEntryDet", conSchool, tranObj)
                                            saveTrialMarkEntryDet(False, trialEntryId, trialEntryDetId, SubSubjectTrialEntryByIdOld, dtStudents.Rows(iE)("AdmissionNo"), "A", tranObj)
                                        End If
                                    Else

                                        strQry = "SELECT USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId  Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & trialEntryId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & dtStudents.Rows(iE)("AdmissionNo") & " )) "

                                        If tranObj Is Nothing Then
                                            cmd = New OleDb.OleDbCommand(strQry, conSchool)
                                        Else
                                            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                                        End If

                                        If cmd.ExecuteScalar IsNot Nothing Then
                                            trialEntryDetId = cmd.ExecuteScalar
                                            ' Argument order: existence flag, the
                                            ' CourseSubjectTrialId (held in trialEntryId here),
                                            ' the detail id, the header TrialEntryId, the student,
                                            ' the attendance and the summed mark.
                                            saveTrialMarkEntryDet(True, trialEntryId, trialEntryDetId, SubSubjectTrialEntryByIdOld, dtStudents.Rows(iE)("AdmissionNo"), "P", tranObj, SubSubjectMarkSum)
                                        Else
                                            trialEntryDetId = getNewId("TrialEntryDetId", "USATrialMarkEntryDet", conSchool, tranObj)
                                            saveTrialMarkEntryDet(False, trialEntryId, trialEntryDetId, SubSubjectTrialEntryByIdOld, dtStudents.Rows(iE)("AdmissionNo"), "P", tranObj, SubSubjectMarkSum)
                                        End If
                                    End If
                                Else
                                    ' A student with no sub-subject rows for this subject loses
                                    ' any converted detail for this CourseSubjectTrialId, so a
                                    ' rerun drops results whose source marks are gone.
                                    strQry = "DELETE  USATrialMarkEntryDet.*
                                                FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                                                WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & dtStudents.Rows(iE)("AdmissionNo") & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & trialEntryId & "))"

                                    If tranObj Is Nothing Then
                                        cmd = New OleDb.OleDbCommand(strQry, conSchool)
                                    Else
                                        cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)

                                    End If
                                    cmd.ExecuteNonQuery()
                                End If

                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the header from the new TrialEntryId, the CourseSubjectTrialId, the course subject
    ''' and the selected term, and saves it with an empty condition, as the other new rows in this
    ''' form are saved.
    ''' </summary>
    Private Sub saveTrialMarkEntry(ByVal trialEntryId As Integer, ByVal courseSubjectTrialId As Integer, ByVal CourseSubjectId As Integer, ByVal tranObj As OleDb.OleDbTransaction)
        ht = New Hashtable
        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("CourseSubjectTrialId", courseSubjectTrialId)
        ht.Add("CourseSubjectId", CourseSubjectId)
        ht.Add("TermId", cboTerm.SelectedValue)
        saveRecords("USATrialMarkEntry", ht, "", conSchool, tranObj)
    End Sub

    ''' <summary>
    ''' Writes the per-division entry-by row with StaffId and SubjectId set to null, which is what
    ''' the SubjectId IS NULL lookup in GenerateConvertedMarks matches. With isExists the row is
    ''' targeted by TrialEntryById; otherwise the id column is added and the condition is empty.
    ''' </summary>
    Private Sub saveTrialMarkentryBy(ByVal isExists As Boolean, ByVal trialEntryId As Integer, ByVal trialEntryById As Integer, ByVal DivId As Integer, ByVal tranObj As OleDb.OleDbTransaction)
        ht = New Hashtable
        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("DivisionId", DivId)
        ht.Add("StaffId", DBNull.Value)
        ht.Add("UserId", gLoginUserId)
        ht.Add("EntryDate", sqlDate(dtpDate.Value, True))
        ht.Add("SubjectId", DBNull.Value)
        If isExists Then
            saveRecords("USATrialEntryBy", ht, "TrialEntryById=" & trialEntryById, conSchool, tranObj)
        Else
            ht.Add("TrialEntryById", trialEntryById)
            saveRecords("USATrialEntryBy", ht, "", conSchool, tranObj)
        End If
    End Sub

    ''' <summary>
    ''' Builds one converted detail row. Absent students get null Mark, MarkInPer and GradeId.
    ''' Present students get the summed mark, its percentage of the trial's MaxMark and the grade
    ''' whose range contains it. SubSubjectMarkSum defaults to -1 and is passed only on the present
    ''' path.
    ''' </summary>
    Private Sub saveTrialMarkEntryDet(ByVal isExists As Boolean, ByVal CourseSubjectTrialId As Integer, ByVal trialEntryDetId As Integer, ByVal trialEntryId As Integer, ByVal AdmissionNo As Integer, ByVal Attendance As String, ByVal tranObj As OleDb.OleDbTransaction, Optional ByVal SubSubjectMarkSum As Decimal = -1)
        Dim studentMaxMark As Decimal = 0
        Dim studentMark As Decimal = 0
        ht = New Hashtable
        ht.Add("TrialEntryId", trialEntryId)
        ht.Add("AdmissionNo", AdmissionNo)
        If Attendance = "A" Then
            ht.Add("Mark", DBNull.Value)
            ht.Add("MarkInPer", DBNull.Value)
            ht.Add("GradeId", DBNull.Value)
        Else
            ht.Add("Mark", SubSubjectMarkSum)
            ' MaxMark is read for the CourseSubjectTrialId, term and trial; when no row is found,
            ' the percentage stays 0.
            strQry = "Select MaxMark FROM USACourseSubjectTrial WHERE USACourseSubjectTrial.CourseSubjectTrialId=" & CourseSubjectTrialId & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
            Dim dtStudMaxMark As DataTable = getDataTable(strQry, conSchool, tranObj)

            If dtStudMaxMark.Rows.Count > 0 Then
                studentMaxMark = dtStudMaxMark.Rows(0)("MaxMark")
                ' Percentage is sum divided by MaxMark, times 100, before rounding; for example,
                ' 40 out of 50 gives 80.
                studentMark = (SubSubjectMarkSum / studentMaxMark) * 100
            End If

            ' The rounded value is both stored and used for the grade match, so the stored
            ' percentage and grade agree.
            studentMark = ourRound(studentMark)
            ht.Add("MarkInPer", studentMark)

            Dim dtGrade As DataTable = getGrade(tranObj)
            ' Both range ends are inclusive, so 80 matches a grade with MinPercentage 75 and
            ' MaxPercentage 85. If ranges overlap, the first matching row wins; with no match the
            ' GradeId is null.
            Dim selectRow() As DataRow = dtGrade.Select("MinPercentage<=" & studentMark & " AND MaxPercentage>=" & studentMark)
            If selectRow.Count > 0 Then
                ht.Add("GradeId", selectRow(0)("GradeId"))
            Else
                ht.Add("GradeId", DBNull.Value)
            End If
        End If
        ' Attendance passes through strSQL before it is stored, and Description is set to null on
        ' every save.
        ht.Add("Attendance", strSQL(Attendance))
        ht.Add("Description", DBNull.Value)

        If isExists Then
            saveRecords("USATrialMarkEntryDet", ht, "TrialEntryDetId=" & trialEntryDetId, conSchool, tranObj)
        Else
            ht.Add("TrialEntryDetId", trialEntryDetId)
            saveRecords("USATrialMarkEntryDet", ht, "", conSchool, tranObj)
        End If
    End Sub

    ''' <summary>
    ''' Grades come from the grade type of the course part with PartId gcnstPart1Id. Each row
    ''' carries the MinPercentage and MaxPercentage used for the range match.
    ''' </summary>
    Private Function getGrade(Optional ByVal tranObj As OleDb.OleDbTransaction = Nothing)
        Dim dtGradeMaster As DataTable
        strQry = "Select GradeTypeId,EntryMethod FROM USACoursePart WHERE PartId=" & gcnstPart1Id & " And CourseId=" & cboCourse.SelectedValue
        Dim dtCoursePart As DataTable = getDataTable(strQry, conSchool, tranObj)

        If dtCoursePart.Rows.Count > 0 Then
            strQry = "SELECT GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage  FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & dtCoursePart.Rows(0)("GradeTypeId")
            dtGradeMaster = getDataTable(strQry, conSchool, tranObj)
        End If

        Return dtGradeMaster
    End Function

    ''' <summary>
    ''' Undoes GenerateConvertedMarks for the same selection, using the same subject and division
    ''' expansion and the same progress steps. For each pair with sub-subject entries, it clears
    ''' dependent finals and deletes every listed student's converted detail for the term and
    ''' CourseSubjectTrialId. Headers left with neither details nor entry-by rows are removed at the
    ''' end.
    ''' </summary>
    Private Sub deleteConvertMarks(ByVal tranObj As OleDb.OleDbTransaction)

        Dim strQry As String
        Dim dtStudents As New DataTable
        Dim dtSubSubjectTrialMarkEntry As New DataTable
        Dim dtTrialEntryBy As New DataTable
        Dim dsCourseSubjectId As New DataTable
        Dim dtDivision As New DataTable
        Dim dblIncPbSize As Decimal = 0.0
        Dim dblpbValue As Decimal = 0.0
        Dim intpbProgress As Integer = 0
        Dim SubjectValues As String = String.Empty
        Dim DivisionValues As String = String.Empty
        Dim CourseSubjectTrialId As Integer = -1

        flagGenerate = 0
        lblpbPercent.Text = "0%"
        pbSubSubjectConversion.Minimum = 0
        pbSubSubjectConversion.Maximum = 100

        If cboSubject.SelectedValue = -9999 Then
            For i As Integer = 0 To cboSubject.Items.Count - 1
                If cboSubject.Items(i)(1) <> -9999 Then
                    SubjectValues &= cboSubject.Items(i)(1) & ","
                End If
            Next
            SubjectValues = SubjectValues.TrimEnd(",")
        Else
            SubjectValues = cboSubject.SelectedValue
        End If

        If SubjectValues <> "" Then
            Dim ColArr As String
            ColArr = SubjectValues.ToString()
            Dim stlst() As String = ColArr.Split(",")
            dsCourseSubjectId.Columns.Add("CourseSubjectId")
            For Each s As String In stlst
                dsCourseSubjectId.Rows.Add(s)
            Next
        End If

        If cboDivision.SelectedValue = -9999 Then
            For i As Integer = 0 To cboDivision.Items.Count - 1
                If cboDivision.Items(i)(0) <> -9999 Then
                    DivisionValues &= cboDivision.Items(i)(0) & ","
                End If
            Next
            DivisionValues = DivisionValues.TrimEnd(",")
        Else
            DivisionValues = cboDivision.SelectedValue
        End If

        If DivisionValues <> "" Then
            Dim ColArr As String
            ColArr = DivisionValues.ToString()
            Dim stlst() As String = ColArr.Split(",")
            dtDivision.Columns.Add("DivisionId")
            For Each s As String In stlst
                dtDivision.Rows.Add(s)
            Next
        End If

        dblIncPbSize = 100 / (dtDivision.Rows.Count * dsCourseSubjectId.Rows.Count)

        For ih As Integer = 0 To dtDivision.Rows.Count - 1

            strQry = "Select ClassNo, AdmissionNo, Name,AdmissionNoActual FROM Students  WHERE Students.CourseID=" & cboCourse.SelectedValue & " AND Students.DivisionID=" & dtDivision.Rows(ih)("DivisionID")
            strQry = strQry & " ORDER BY ClassNo,Name "
            If tranObj Is Nothing Then
                dtStudents = getDataTable(strQry, conSchool)
            Else
                dtStudents = getDataTable(strQry, conSchool, tranObj)
            End If

            If dtStudents.Rows.Count > 0 Then

                uVisibleControls(True, pbSubSubjectConversion, lblpbPercent)

                For ij As Integer = 0 To dsCourseSubjectId.Rows.Count - 1

                    dblpbValue += dblIncPbSize
                    intpbProgress = CInt(dblpbValue)
                    If dblpbValue < 100.0 Then
                        pbSubSubjectConversion.Value = intpbProgress
                        lblpbPercent.Text = intpbProgress & "%"
                    Else
                        pbSubSubjectConversion.Value = 100
                        lblpbPercent.Text = "100%"
                    End If

                    CourseSubjectTrialId = -1

                    Dim dtPass As New DataTable

                    ' Unlike the generate pass, this lookup also returns
                    ' CourseSubjectAssessmentId; only the first row's ids are used.
                    strQry = "SELECT Distinct  USACourseSubSubjectTrial.CourseSubjectTrialId,USACourseSubjectTrial.CourseSubjectAssessmentId
                            FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                            WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & dsCourseSubjectId.Rows(ij)("CourseSubjectId") & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessmentType.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))"
                    If tranObj Is Nothing Then
                        dtPass = getDataTable(strQry, conSchool)
                    Else
                        dtPass = getDataTable(strQry, conSchool, tranObj)
                    End If

                    If dtPass.Rows.Count > 0 Then
                        CourseSubjectTrialId = dtPass.Rows(0)("CourseSubjectTrialId")
                        strQry = "SELECT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId, USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId, USASubSubjectTrialEntryBy.SubSubjectTrialEntryById, USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubSubjectTrialMarkEntryDet.Mark, USASubSubjectTrialMarkEntryDet.Attendance,USACourseSubjectTrial.CourseSubjectAssessmentId
                                  FROM USACourseSubjectTrial INNER JOIN ((USACourseSubSubjectTrial INNER JOIN (USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId 
                                  WHERE (((USASubSubjectTrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & dtDivision.Rows(ih)("DivisionID") & ") AND ((USACourseSubSubjectTrial.CourseSubjectTrialId)=" & CourseSubjectTrialId & ") AND ((USACourseSubSubjectTrial.CourseSubjectId)=" & dsCourseSubjectId.Rows(ij)("CourseSubjectId") & "))"

                        If tranObj Is Nothing Then
                            dtSubSubjectTrialMarkEntry = getDataTable(strQry, conSchool)
                        Else
                            dtSubSubjectTrialMarkEntry = getDataTable(strQry, conSchool, tranObj)
                        End If

                        ' Deletion runs only where sub-subject marks still exist for this
                        ' division, so converted rows whose source entries are gone are not
                        ' touched by this pass.
                        If dtSubSubjectTrialMarkEntry.Rows.Count > 0 Then

                            If delConversionChecking(tranObj, dtPass.Rows(0)("CourseSubjectAssessmentId")) Then
                                deleteConversion(tranObj)
                            End If
                            For iE As Integer = 0 To dtStudents.Rows.Count - 1
                                strQry = "SELECT  USATrialMarkEntryDet.TrialEntryDetId
                                                FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                                               WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & dtStudents.Rows(iE)("AdmissionNo") & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & CourseSubjectTrialId & "))"
                                If tranObj Is Nothing Then
                                    cmd = New OleDb.OleDbCommand(strQry, conSchool)
                                Else
                                    cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                                End If
                                ' Existence is checked before the delete so flagGenerate can
                                ' report whether anything was removed.
                                If cmd.ExecuteScalar IsNot Nothing Then
                                    flagGenerate = 1
                                End If

                                strQry = "DELETE  USATrialMarkEntryDet.*
                                                FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                                               WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & dtStudents.Rows(iE)("AdmissionNo") & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & CourseSubjectTrialId & "))"
                                If tranObj Is Nothing Then
                                    cmd = New OleDb.OleDbCommand(strQry, conSchool)
                                Else
                                    cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                                End If

                                cmd.ExecuteNonQuery()
                            Next

                            ' Entry-by rows for the division are deleted after its detail rows.
                            ' flagGenerate is not reset per pair, so once it is 1 this delete also
                            ' runs for every later division and subject in the pass.
                            If flagGenerate = 1 Then
                                strQry = "DELETE USATrialEntryBy.*
                                        FROM USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId
                                        WHERE (((USATrialEntryBy.DivisionId)=" & dtDivision.Rows(ih)("DivisionID") & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectTrialId)=" & CourseSubjectTrialId & "))"
                                If tranObj Is Nothing Then
                                    cmd = New OleDb.OleDbCommand(strQry, conSchool)
                                Else
                                    cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
                                End If
                                cmd.ExecuteNonQuery()
                            End If

                        End If
                    End If
                Next
            End If
        Next

        ' Header cleanup covers each USATrialMarkEntry for the term, trial, assessment type and
        ' listed subjects. A header is deleted only when no detail or entry-by row still points to
        ' it, so headers still used by other divisions remain.
        If flagGenerate = 1 Then
            strQry = "Select USATrialMarkEntry.TrialEntryId        
                        FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
                        WHERE (((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessmentType.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId) In (" & SubjectValues & ")))"
            If tranObj Is Nothing Then
                dtTrialEntryBy = getDataTable(strQry, conSchool)
            Else
                dtTrialEntryBy = getDataTable(strQry, conSchool, tranObj)
            End If

            If dtTrialEntryBy.Rows.Count > 0 Then
                For ik As Integer = 0 To dtTrialEntryBy.Rows.Count - 1

                    If Not mdlDatabase.isExistingRecord("USATrialMarkEntryDet ", "TrialEntryId=" & dtTrialEntryBy.Rows(ik)("TrialEntryId"), tranObj) AndAlso Not mdlDatabase.isExistingRecord("USATrialEntryBy ", "TrialEntryId=" & dtTrialEntryBy.Rows(ik)("TrialEntryId"), tranObj) Then
                        mdlDatabase.deleteRecords("USATrialMarkEntry", "TrialEntryId=" & dtTrialEntryBy.Rows(ik)("TrialEntryId"), conSchool, tranObj)
                    End If

                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes results derived from the converted marks, as directed by the flags that
    ''' delConversionChecking has just set. Periodic results are deleted child first: detail, then
    ''' mark, then final rows, each by distinct id. Course final rows for the selected term go from
    ''' assessment up to term, and an overall row goes only when it has no rows in another term.
    ''' </summary>
    Private Sub deleteConversion(ByVal tranObj As OleDb.OleDbTransaction)
        Dim dtFinalData As DataTable
        Dim FilterRow() As DataRow

        Dim dtPass As New DataTable
        Dim dtFinal As New DataTable
        Dim dtDetails As New DataTable
        Dim dtMarks As New DataTable
        Dim dtCourseOver As New DataTable
        Dim dtTerm As New DataTable
        Dim dtAssessment As New DataTable

        If PexistConvert = True Then
            dtPass = New DataTable
            dtDetails = New DataTable
            dtMarks = New DataTable
            dtFinal = New DataTable
            dtPass = getDataTable("Select USAPeriodicAssessmentFinal.PAFinalId, USAPeriodicAssessmentFinalMark.PAFinalMarkId, USAPeriodicAssessmentFinalMarkDet.PAFinalMarkDetId FROM ((((USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal On USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinalMark On USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN USAPeriodicAssessmentFinalMarkDet On USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On (USACourseSubjectTrial.TermId = USAPeriodicAssessmentFinal.TermId) And (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")))", conSchool, tranObj)

            ' ToTable(True, column) returns distinct ids per level, since the joined rows repeat
            ' parent ids once for every detail.
            dtFinal = dtPass.DefaultView.ToTable(True, "PAFinalMarkDetId")
            dtDetails = dtPass.DefaultView.ToTable(True, "PAFinalMarkId")
            dtMarks = dtPass.DefaultView.ToTable(True, "PAFinalId")

            For i As Integer = 0 To dtFinal.Rows.Count - 1
                mdlDatabase.deleteRecords("USAPeriodicAssessmentFinalMarkDet", "PAFinalMarkDetId=" & dtFinal.Rows(i)("PAFinalMarkDetId"), conSchool, tranObj)
            Next
            For i As Integer = 0 To dtDetails.Rows.Count - 1
                mdlDatabase.deleteRecords("USAPeriodicAssessmentFinalMark", "PAFinalMarkId=" & dtDetails.Rows(i)("PAFinalMarkId"), conSchool, tranObj)
            Next
            For i As Integer = 0 To dtMarks.Rows.Count - 1
                mdlDatabase.deleteRecords("USAPeriodicAssessmentFinal", "PAFinalId=" & dtMarks.Rows(i)("PAFinalId"), conSchool, tranObj)
            Next
        End If


        ' The final query reads every term of the course and filters by term in memory, so the
        ' other-term check below uses the same snapshot.
        If TexistConvert = True Then

            dtPass = New DataTable
            dtAssessment = New DataTable
            dtTerm = New DataTable
            dtCourseOver = New DataTable

            dtPass = getDataTable("Select USACourseFinalOverAll.FinalId, USACourseFinalTerm.FinalTermId, USACourseFinalAssessment.FinalAssessmentId,USACourseFinalTerm.TermId From USACoursePart INNER Join (USACourseSubject INNER Join ((USACourseFinalOverAll INNER Join USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER Join USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) On USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where (((USACoursePart.CourseId) =" & cboCourse.SelectedValue & ")) ", conSchool, tranObj)

            ' With no row for the selected term, the three id tables stay empty and nothing is
            ' deleted.
            FilterRow = dtPass.Select("TermId=" & cboTerm.SelectedValue)
            If FilterRow.Count > 0 Then
                dtFinalData = FilterRow.CopyToDataTable()
                dtAssessment = dtFinalData.DefaultView.ToTable(True, "FinalAssessmentId")
                dtTerm = dtFinalData.DefaultView.ToTable(True, "FinalTermId")
                dtCourseOver = dtFinalData.DefaultView.ToTable(True, "FinalId")
            End If

            For ij As Integer = 0 To dtAssessment.Rows.Count - 1
                mdlDatabase.deleteRecords("USACourseFinalAssessment", "FinalAssessmentId=" & dtAssessment.Rows(ij)("FinalAssessmentId"), conSchool, tranObj)
            Next

            For ij As Integer = 0 To dtTerm.Rows.Count - 1
                mdlDatabase.deleteRecords("USACourseFinalTerm", "FinalTermId=" & dtTerm.Rows(ij)("FinalTermId"), conSchool, tranObj)
            Next

            For ij As Integer = 0 To dtCourseOver.Rows.Count - 1

                ' dtPass was read before these deletes, so the check sees the finals as they were.
                ' For example, FinalId 7 with rows for terms 1 and 2 is kept when term 1 is
                ' selected, and is deleted when it has only term 1 rows.
                FilterRow = dtPass.Select("FinalId=" & dtCourseOver.Rows(ij)("FinalId") & " And TermId <>" & cboTerm.SelectedValue)
                If FilterRow.Count = 0 Then
                    mdlDatabase.deleteRecords("USACourseFinalOverAll", "FinalId=" & dtCourseOver.Rows(ij)("FinalId"), conSchool, tranObj)
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Sets PexistConvert, TexistConvert and PValues for deleteConversion, and returns True in
    ''' every case. Both flags and PValues are reset at the start, so nothing carries over from a
    ''' previous subject or division.
    ''' </summary>
    Private Function delConversionChecking(ByVal tranObj As OleDb.OleDbTransaction, ByVal CourseSubjectAssessmentId As Integer) As Boolean

        Dim cmd As New OleDb.OleDbCommand
        PexistConvert = False
        TexistConvert = False
        Dim strQry As String
        Dim dtPassCheck As New DataTable

        PValues = String.Empty
        ' Selects periodic assessments of the course and term that include the selected trial and
        ' whose AssessmentId is the one behind CourseSubjectAssessmentId. Their ids become
        ' PValues; for example, 4 and 9 give '4,9'.
        strQry = "SELECT USACoursePeriodicAssessment.PeriodicAssessmentId From USACoursePeriodicAssessment INNER Join USACoursePeriodicAssessmentDet On USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                            Where (((USACoursePeriodicAssessment.CourseId) =" & cboCourse.SelectedValue & ") And ((USACoursePeriodicAssessment.AssessmentId) =  
                            (SELECT USACourseSubjectAssessment.AssessmentId FROM USACourseSubjectAssessment WHERE (((USACourseSubjectAssessment.CourseSubjectAssessmentId)=" & CourseSubjectAssessmentId & "))))
                            And ((USACoursePeriodicAssessment.TermId) =" & cboTerm.SelectedValue & ") And ((USACoursePeriodicAssessmentDet.TrialId) =" & cboTrial.SelectedValue & ")) "
        dtPassCheck = getDataTable(strQry, conSchool, tranObj)
        If dtPassCheck.Rows.Count > 0 Then
            For i As Integer = 0 To dtPassCheck.Rows.Count - 1
                PValues = PValues & dtPassCheck.Rows(i)("PeriodicAssessmentId") & ","
            Next
            PValues = PValues.TrimEnd(",")

            ' PexistConvert turns on only if a periodic-assessment final exists for the course,
            ' term and one of those ids; SELECT DISTINCT 1 yields a value when any row matches and
            ' Nothing otherwise.
            strQry = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                 WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")) And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")) "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            If cmd.ExecuteScalar IsNot Nothing Then
                PexistConvert = True
            End If
        End If

        ' A final setting for this assessment, trial and term must exist first; without one,
        ' TexistConvert stays False.
        strQry = "Select USACourseFinalSetting.FinalSettingId From USACourseFinalSetting INNER Join USACourseFinalSettingDet On USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId 
                            Where (((USACourseFinalSetting.CourseSubjectAssessmentId) =" & CourseSubjectAssessmentId & ") And ((USACourseFinalSettingDet.TrialId) =" & cboTrial.SelectedValue & ") And ((USACourseFinalSetting.TermId) =" & cboTerm.SelectedValue & ")) "
        dtPassCheck = getDataTable(strQry, conSchool, tranObj)

        If dtPassCheck.Rows.Count > 0 Then
            ' TexistConvert turns on when any final term row exists for the course and term,
            ' whatever its subject.
            strQry = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                       WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")) "

            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            If cmd.ExecuteScalar IsNot Nothing Then
                TexistConvert = True
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Setup errors go to errorTrap instead of stopping the form from opening.
    ''' </summary>
    Private Sub frmSubSubjectConversion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            init()
            btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A refill that sets a DataSource also raises SelectedIndexChanged. The ActiveControl name
    ''' check limits the cascade to changes made while this combo has focus. A course change then
    ''' refills every dependent combo in order, each reading the value above it.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                    fillDivision()
                    fillSubSubject()
                    fillAssessmentType()
                    fillTerm()
                    fillTrial()
                    cboCourse.Select()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Division feeds no other combo, so this handler only keeps focus on it.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboDivision" And cboCourse.SelectedValue <> Nothing Then
                    cboDivision.Select()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Re-checks the save right and refills assessment type, term and trial, which all filter on
    ''' the subject, or on none for 'All'.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" And cboSubject.SelectedValue <> Nothing Then
                    btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
                    fillAssessmentType()
                    fillTerm()
                    fillTrial()
                    cboSubject.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A new assessment type narrows terms and then trials; the subject and division lists stay as
    ''' they are.
    ''' </summary>
    Private Sub cboAssessmentType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAssessmentType.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboAssessmentType" Then
                    fillTerm()
                    fillTrial()
                    cboAssessmentType.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' A new term changes only the trial list, which filters on term.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" Then
                    fillTrial()
                    cboTerm.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTrial" Then
                    cboTrial.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The transaction starts only after validation passes. blnBeginTranStarted tells the catch
    ''' block whether a rollback is needed, and it is cleared right after Commit, so a later error
    ''' does not roll back a committed transaction.
    ''' </summary>
    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim blnBeginTranStarted As Boolean = False
        Try
            Me.Cursor = Cursors.WaitCursor
            If isValidGenerate() Then
                tranObj = conSchool.BeginTransaction
                blnBeginTranStarted = True
                GenerateConvertedMarks(tranObj)
                tranObj.Commit()
                blnBeginTranStarted = False
                uVisibleControls(False, pbSubSubjectConversion, lblpbPercent)
                ' flagGenerate 0 means no student in any selected division had sub-subject marks,
                ' so the transaction committed without changes.
                If flagGenerate = 1 Then
                    uMsgI("Generated successfully")
                    fillTrial()
                    cboTrial.Select()
                Else
                    uMsgE("No data to generate")
                    btnGenerate.Focus()
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            uVisibleControls(False, pbSubSubjectConversion, lblpbPercent)
            If blnBeginTranStarted Then tranObj.Rollback()
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Validates with isDelete 1 so rank-list messages read 'Can't Delete', then asks for
    ''' confirmation. Declining leaves the data and the cursor unchanged.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranObj As OleDb.OleDbTransaction
        Dim blnBeginTranStarted As Boolean = False
        Try
            If isValidGenerate(1) Then
                If uMsgBoxDelete(cnstFormCaption, " Sub Subject Conversion") Then
                    Me.Cursor = Cursors.WaitCursor
                    tranObj = conSchool.BeginTransaction
                    blnBeginTranStarted = True
                    deleteConvertMarks(tranObj)
                    tranObj.Commit()
                    blnBeginTranStarted = False

                    uVisibleControls(False, pbSubSubjectConversion, lblpbPercent)

                    ' flagGenerate 1 here means at least one converted detail row was found and
                    ' deleted.
                    If flagGenerate = 1 Then
                        uMsgI("Deleted succesfully")
                    Else
                        uMsgI("No data to delete")
                    End If
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            uVisibleControls(False, pbSubSubjectConversion, lblpbPercent)
            If blnBeginTranStarted = True Then tranObj.Rollback()
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads every combo from the database and hides the progress controls.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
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
    ''' Enter moves focus through course, division, subject, assessment type, term, trial, date and
    ''' Generate; each KeyDown handler below advances it one step.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboDivision.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboSubject.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboAssessmentType.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboAssessPromo_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAssessmentType.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTerm.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                cboTrial.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTrial_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTrial.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                dtpDate.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The Enter chain ends on Generate, focusing it without clicking it.
    ''' </summary>
    Private Sub dtpDate_KeyDown(sender As Object, e As KeyEventArgs) Handles dtpDate.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                btnGenerate.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
