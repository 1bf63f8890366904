' Lets the user pick a course, part and subject, then removes the related settings, mark-entry,
' rank-list and upload rows inside one OleDb transaction on conSchool. The course combo feeds the
' part combo, and course plus part feed the subject combo; each is refilled through
' ucboFillBySort. On Delete, isValidDelete checks the picks and runs the existence queries, which
' call getSubjectId to write a comma-separated subject id list into cboSubject.Tag. delete then
' reads that same Tag for every IN (...) filter, so it depends on validation having run first in
' the same click. Mark entries found while the checkbox is clear block the delete.
Imports System.Data.OleDb
Public Class frmDeleteSettings
    ''' <summary>
    ''' Caption passed to uMsgBoxDelete when asking the user to confirm the delete; nothing else in
    ''' this form reads it.
    ''' </summary>
    Dim cnstFormCaption As String = "Settings"
    ''' <summary>
    ''' Startup sequence run once from the Load handler: set up the window first, then fill the
    ''' combos and reset the inputs through refreshForm.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call refreshForm()
    End Sub
    Private Sub initForm()
        Call showTitleIcon(Me)
    End Sub
    ''' <summary>
    ''' Rebuilds all three combos from scratch. Only the course list gets real rows here. The part
    ''' and subject lists are built with queries that match nothing, so they stay without data rows
    ''' until a course and part are chosen.
    ''' </summary>
    Private Sub initCombo()
        ' DataSource is cleared before each refill so the combo drops its old binding before
        ' ucboFillBySort binds a new list.
        cboCourse.DataSource = Nothing
        ' Courses are listed by CourseID and Description, sorted ascending on CourseOrder.
        Call ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, 0, 0, 1, 0, 0, "2", "Asc", "CourseOrder", Nothing)
        cboPart.DataSource = Nothing
        ' The WHERE 1=2 filter is always false. It keeps the part combo's column layout but gives
        ' it no rows, because the parts depend on a course not yet chosen.
        Call ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster  WHERE 1=2", cboPart, conSchool, 0, 0, 1, 0, 0, "2", "Asc", "USAPartMaster.PartOrder", Nothing)
        cboSubject.DataSource = Nothing
        ' Same empty-list technique for subjects. The join runs USACoursePart to USACourseSubject
        ' to USASubjectMaster, so fillSubject can later reuse the same FROM clause with a real
        ' filter.
        Call ucboFillBySort("USACourseSubject.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, True, 0, 0, 0, 0, "2", "Asc", "", Nothing)

    End Sub
    ''' <summary>
    ''' Returns the form to its starting state. It is used at startup, by the Refresh button and
    ''' after a successful delete, so each delete cycle starts from fresh lists.
    ''' </summary>
    Private Sub refreshForm()
        Call initCombo()
        ' Clearing the checkbox means deleting mark entries has to be chosen again for every
        ' delete. isValidDelete treats an unchecked box as a refusal when mark entries exist.
        chkbxMarkEntryDelete.Checked = False
        ' Focus goes to the course combo. The SelectedIndexChanged handlers only react when their
        ' own combo is the active control, so this puts the user where the chain of refills
        ' begins.
        cboCourse.Focus()
    End Sub
    ''' <summary>
    ''' Fills the part combo with the parts linked to the chosen course. It is called from the
    ''' course change handler just before fillSubject, so the subject list is rebuilt against the
    ''' new part list.
    ''' </summary>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        ' -99999 in the course combo is treated as no course chosen (isValidDelete prompts "Select
        ' Course" for it). That case falls through to the empty query below.
        If cboCourse.SelectedValue <> -99999 Then
            ' Parts come from USAPartMaster joined to USACoursePart on PartId and filtered by
            ' CourseId, so only parts mapped to this course appear. They are sorted by PartOrder.
            ' The course id is spliced into the SQL text as a number.
            Call ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart On USAPartMaster.PartId = USACoursePart.PartId WHERE CourseId=" & cboCourse.SelectedValue, cboPart, conSchool, 0, 0, 1, 0, 0, "2", "Asc", "PartOrder", Nothing)
        Else
            ' Same always-false query as initCombo, leaving the part list empty.
            Call ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster  WHERE 1=2", cboPart, conSchool, 0, 0, 1, 0, 0, "2", "Asc", "USAPartMaster.PartOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Fills the subject combo with the subjects mapped to the current course and part, or with an
    ''' empty list when the tested combo values are -99999.
    ''' </summary>
    Private Sub fillSubject()
        ' Unbinding here also resets the subject combo's selection before the condition below is
        ' evaluated.
        cboSubject.DataSource = Nothing
        If cboSubject.SelectedValue <> -99999 And cboPart.SelectedValue <> -99999 Then

            ' Subjects are found through USACourseSubject rows whose CoursePartId belongs to a
            ' USACoursePart row matching both PartId and CourseId. They are ordered by
            ' USACourseSubject.SlOrder. SubjectName comes from USASubjectMaster.
            Call ucboFillBySort("USACourseSubject.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & cboPart.SelectedValue & " AND CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, True, 0, 0, 0, 0, "2", "Asc", "USACourseSubject.SlOrder", Nothing)

        Else
            ' Fallback to the always-false filter, giving a subject list with no rows.
            Call ucboFillBySort("USACourseSubject.SubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, True, 0, 0, 0, 0, "2", "Asc", "", Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Puts the subject id filter used by every IN (...) clause into cboSubject.Tag, as a string.
    ''' isExistInMarkEntries and isExistInSettings both call it, and delete reads the Tag they leave
    ''' behind.
    ''' </summary>
    Private Sub getSubjectId()
        ' Tag is reset first so ids from an earlier run never leak into this one.
        cboSubject.Tag = ""
        ' A selected value of -9999 selects every listed subject: the Id of each item after the
        ' first is joined with commas. Any other value is used as the only id.
        If cboSubject.SelectedValue = -9999 Then
            Dim itemCnt As Integer
            ' itemCnt is the last index, and the loop starts at 1, so item 0 is never included.
            ' Example: four items with Ids 0, 12, 15, 18 give itemCnt 3, and indices 1 to 3
            ' produce "12,15,18". With a single item the loop does not run and Tag stays at its
            ' reset value.
            itemCnt = cboSubject.Items.Count - 1
            Dim Index As Integer
            For Index = 1 To itemCnt
                ' The first id goes in with no leading comma, and every later one is appended
                ' after a comma. This keeps the list valid inside IN (...).
                If Index = 1 Then
                    Dim cboitem As System.Data.DataRowView
                    cboitem = cboSubject.Items(Index)
                    ' Each combo item is a DataRowView, so the id is read from its "Id" column
                    ' rather than from the combo's value member.
                    cboSubject.Tag = cboitem.Item("Id").ToString
                Else
                    Dim cboitem As System.Data.DataRowView
                    cboitem = cboSubject.Items(Index)
                    cboSubject.Tag += "," + cboitem.Item("Id").ToString
                End If
            Next
        Else
            ' The selected subject id alone becomes the filter, giving an IN list with one value.
            cboSubject.Tag = cboSubject.SelectedValue
        End If

    End Sub
    ''' <summary>
    ''' Reports whether any mark, rank-list or upload data exists for the chosen course, part and
    ''' subject ids. It runs a chain of existence queries and stops at the first one that finds a
    ''' row. isValidDelete uses a True result to insist that the mark-entry checkbox be ticked.
    ''' </summary>
    Private Function isExistInMarkEntries() As Boolean
        Dim cmd As New OleDbCommand
        Dim strExist As String
        ' Refreshes cboSubject.Tag before the queries below splice it into their IN clauses.
        getSubjectId()
        Dim result As Boolean
        'Reschedule list
        strExist = "SELECT 1" &
        vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATermRankListDet ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId" &
        vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
        ' These checks run on conSchool without the transaction, because validation happens before
        ' btnDelete_Click begins one.
        cmd = New OleDbCommand(strExist, conSchool)
        ' ExecuteScalar returns the first column of the first row. SELECT 1 yields 1 when at least
        ' one joined row matches, and Nothing when none do, which is not equal to 1. So each test
        ' is true only if some row exists.
        If cmd.ExecuteScalar = 1 Then
            result = True
        Else
            'restricting if exist in periodic Rank List
            strExist = "SELECT 1" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicRankListDet ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Second check: periodic rank list details, reached by the same CourseSubjectId join
            ' as the term rank list query above.
            cmd = New OleDbCommand(strExist, conSchool)
            If cmd.ExecuteScalar = 1 Then
                result = True
            Else
                'restricting if exist in trial Rank List
                strExist = "SELECT 1" &
                vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATrialRankListDet ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId" &
                vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                ' Third check: trial rank list details, filtered on the same course, part and
                ' subject ids.
                cmd = New OleDbCommand(strExist, conSchool)
                If cmd.ExecuteScalar = 1 Then
                    result = True
                Else
                    'final power
                    strExist = "SELECT 1 " &
                    vbCrLf & "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
                    vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                    ' Fourth check: final assessment rows. A match needs the whole chain
                    ' USACourseFinalOverAll to USACourseFinalTerm to USACourseFinalAssessment, so
                    ' an overall row with no term or assessment beneath it is not counted.
                    cmd = New OleDbCommand(strExist, conSchool)
                    If cmd.ExecuteScalar = 1 Then
                        result = True
                    Else
                        'periodic final
                        strExist = "SELECT 1 " &
                        vbCrLf & "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
                        vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                        ' Fifth check: periodic final marks. It needs a USAPeriodicAssessmentFinal
                        ' with a mark and at least one mark detail row for the selected course
                        ' subjects.
                        cmd = New OleDbCommand(strExist, conSchool)
                        If cmd.ExecuteScalar = 1 Then
                            result = True
                        Else
                            'periodic mark entry
                            strExist = "SELECT 1 " &
                        vbCrLf & "                         From USACoursePart INNER Join" & vbCrLf &
                        "                         USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId INNER Join" & vbCrLf &
                        "                         USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId " &
                        "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") And ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                            ' Sixth check: sub-subject trial mark entries, joined directly on
                            ' CourseSubjectId.
                            cmd = New OleDbCommand(strExist, conSchool)
                            If cmd.ExecuteScalar = 1 Then
                                result = True
                            Else
                                'trial mark entry
                                strExist = "SELECT 1" &
                                vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USATrialMarkEntry ON USACourseSubjectAssessment.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" &
                                vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                                ' Seventh check: trial mark entries, reached through
                                ' USACourseSubjectAssessment by CourseSubjectId. A subject with no
                                ' assessment row never matches here.
                                cmd = New OleDbCommand(strExist, conSchool)
                                If cmd.ExecuteScalar = 1 Then
                                    result = True
                                Else
                                    'Upload mark
                                    strExist = "SELECT 1" &
                                    vbCrLf & "FROM (Divisions INNER JOIN USAUploadMark ON Divisions.DivisionId = USAUploadMark.DivisionId) INNER JOIN USACoursePart ON Divisions.CourseID = USACoursePart.CourseId" &
                                    vbCrLf & "WHERE (((Divisions.CourseID)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USAUploadMark.SubjectId) In (" & cboSubject.Tag & ")))"
                                    ' Last check: uploaded marks. Unlike the others, it filters
                                    ' the course through Divisions.CourseID and matches
                                    ' USAUploadMark.SubjectId directly against the id list, with
                                    ' USACoursePart joined only by course to apply the part
                                    ' filter.
                                    cmd = New OleDbCommand(strExist, conSchool)
                                    If cmd.ExecuteScalar = 1 Then
                                        result = True
                                    Else
                                        ' Reached only when all eight queries found nothing.
                                        result = False
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Reports whether any settings data exists for the chosen course, part and subject ids, using
    ''' another first-hit chain of existence queries. A False result makes isValidDelete answer "No
    ''' data to delete." whether or not the mark-entry box is ticked.
    ''' </summary>
    Private Function isExistInSettings() As Boolean
        Dim cmd As New OleDbCommand
        Dim strExist As String
        ' Sets cboSubject.Tag again. Because it runs last during validation, this is the Tag value
        ' that delete actually uses.
        getSubjectId()
        Dim result As Boolean
        ' With no subject ids in the Tag, no query is run and result keeps its default of False,
        ' so validation reports that there is nothing to delete.
        If cboSubject.Tag <> Nothing Then
            'final power setting
            strExist = "Select 1 " _
        & " FROM (USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN " &
        "((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN" &
        " USACourseFinalSettingDet On USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" &
        vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strExist, conSchool)
            ' First check: final settings, needing an assessment row that has a
            ' USACourseFinalSetting with at least one detail row.
            If cmd.ExecuteScalar = 1 Then
                result = True
            Else
                'TOOL SETTINGS FOR TRIAL
                strExist = "SELECT 1 " &
               vbCrLf & "FROM ((USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId) INNER JOIN USACoursePart ON USACoursePeriodicAssessment.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
               vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                cmd = New OleDbCommand(strExist, conSchool)
                ' Second check: periodic assessment tool settings. They are keyed on the course,
                ' and the course-part-subject join here only requires that the chosen part and
                ' subjects exist for that course.
                If cmd.ExecuteScalar = 1 Then
                    result = True
                Else
                    '--course subject assessment
                    strExist = "SELECT 1" &
                    vbCrLf & "  FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrialTool INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
                    vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                    cmd = New OleDbCommand(strExist, conSchool)
                    ' Third check: trial tool criteria, needing the full chain assessment to trial
                    ' to trial tool to tool criteria.
                    If cmd.ExecuteScalar = 1 Then
                        result = True
                    Else
                        '--course subject trial tool criteria
                        strExist = "SELECT 1" &
                        vbCrLf & "  FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" &
                        vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                        cmd = New OleDbCommand(strExist, conSchool)
                        ' Fourth check: the same trial tool chain without the criteria table, so
                        ' trial tools that have no criteria are still found.
                        If cmd.ExecuteScalar = 1 Then
                            result = True
                        Else
                            'student options
                            strExist = " SELECT 1" &
                            vbCrLf & "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
                            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                            cmd = New OleDbCommand(strExist, conSchool)
                            ' Fifth check: student options linked to the selected course subjects.
                            If cmd.ExecuteScalar = 1 Then
                                result = True
                            Else
                                'tabulation method
                                strExist = "SELECT 1" &
                                 vbCrLf & "FROM USATabulationMethod" &
                                 vbCrLf & "WHERE ((USATabulationMethod.CourseId)=" & cboCourse.SelectedValue & ")"
                                ' Sixth check: tabulation method. It is keyed on the course alone,
                                ' so any tabulation row for the course counts as settings,
                                ' whatever part or subjects are chosen.
                                cmd = New OleDbCommand(strExist, conSchool)
                                If cmd.ExecuteScalar = 1 Then
                                    result = True
                                Else
                                    'trial set upload
                                    strExist = " SELECT 1" &
                                    vbCrLf & " FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" &
                                    vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                                    cmd = New OleDbCommand(strExist, conSchool)
                                    ' Seventh check: trials defined under the subjects'
                                    ' assessments.
                                    If cmd.ExecuteScalar = 1 Then
                                        result = True
                                    Else
                                        'ave map
                                        strExist = "SELECT 1" &
                                        vbCrLf & " FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" &
                                        vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
                                        cmd = New OleDbCommand(strExist, conSchool)
                                        ' Last check: a bare USACourseSubjectAssessment row for
                                        ' the selected subjects is enough, even when none of the
                                        ' deeper setting tables has data.
                                        If cmd.ExecuteScalar = 1 Then
                                            result = True
                                        Else
                                            result = False
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If

                End If
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Gate for btnDelete_Click. It needs a course and a part. If the checkbox is clear, it refuses
    ''' when mark entries exist, and otherwise needs settings to exist. If the checkbox is ticked,
    ''' it only needs settings to exist. Each failure shows a message, moves focus to the control to
    ''' fix, and returns False.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            Call uMsgE("Select Course")
            cboCourse.Focus()
            isValidDelete = False
            Exit Function
        ElseIf cboPart.SelectedValue = -99999 Then
            Call uMsgE("Select Part")
            cboPart.Focus()
            isValidDelete = False
            Exit Function
            'validation for delete
        ElseIf chkbxMarkEntryDelete.Checked = False Then
            ' Mark data exists but deleting it was not chosen, so the user is told to tick the
            ' checkbox rather than have that data removed silently.
            If isExistInMarkEntries() = True Then
                Call uMsgE("Select 'Delete Mark entry details'")
                chkbxMarkEntryDelete.Focus()
                isValidDelete = False
                Exit Function
            Else
                ' No mark data and no settings for this selection means delete would change
                ' nothing, so the user is told there is no data.
                If isExistInSettings() = False Then
                    Call uMsgE("No data to delete.")
                    cboCourse.Focus()
                    isValidDelete = False
                    Exit Function
                Else
                    isValidDelete = True
                End If
            End If
        ElseIf chkbxMarkEntryDelete.Checked = True Then
            ' With the box ticked, the mark-entry check is skipped, but settings must still exist
            ' for the delete to go ahead.
            If isExistInSettings() = False Then
                Call uMsgE("No data to delete.")
                cboCourse.Focus()
                isValidDelete = False
                Exit Function
            Else
                isValidDelete = True
            End If
        Else
            isValidDelete = True

        End If
    End Function
    ''' <summary>
    ''' Removes every row tied to the chosen course, part and subject ids, using the
    ''' OleDbTransaction passed in so that all statements commit or roll back together. Statements
    ''' run child tables first: each DELETE finds its rows by joining through parent tables that are
    ''' removed later, so removing a parent first would leave its children out of reach of these
    ''' joins. Every command is built with tranObj, so later statements see the earlier deletions.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        Dim cmd As New OleDbCommand
        Dim strDelete As String
        ' cboSubject.Tag holds the id list set by getSubjectId during validation. If it is empty,
        ' nothing is deleted.
        If cboSubject.Tag <> Nothing Then
            'delete term rank list dets
            strDelete = "DELETE USATermRankListDet.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATermRankListDet ON USACourseSubject.CourseSubjectId = USATermRankListDet.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' The DELETE table.* FROM join form removes rows only from the named table, and the
            ' other tables in the join just select which rows.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete term rank list

            If getDataTable("SELECT USATermRankListDet.*" &
           vbCrLf & "FROM (USACoursePart INNER JOIN USATermRankList ON USACoursePart.CourseId = USATermRankList.CourseId) INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId" &
           vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))",
                                       conSchool, tranObj).Rows.Count = 0 Then
                ' The rank-list header for the course is removed only if getDataTable, run inside
                ' the same transaction, finds no details left for the course after the
                ' subject-level delete above. That way, headers still used by other parts or
                ' subjects are kept.
                strDelete = "DELETE USATermRankList.*" &
            vbCrLf & "FROM USATermRankList" &
            vbCrLf & "WHERE (((USATermRankList.CourseId)=" & cboCourse.SelectedValue & "))"
                cmd = New OleDbCommand(strDelete, conSchool, tranObj)
                cmd.ExecuteNonQuery()
            End If
            'delete Periodic rank list dets
            strDelete = "DELETE USAPeriodicRankListDet.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicRankListDet ON USACourseSubject.CourseSubjectId = USAPeriodicRankListDet.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete Periodic rank list
            If getDataTable("SELECT USAPeriodicRankListDet.*" &
           vbCrLf & "FROM (USACoursePart INNER JOIN USAPeriodicRankList ON USACoursePart.CourseId = USAPeriodicRankList.CourseId) INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId" &
           vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))",
                                       conSchool, tranObj).Rows.Count = 0 Then
                ' Same rule for periodic rank list headers: delete only once the course has no
                ' periodic detail rows left.
                strDelete = "DELETE USAPeriodicRankList.*" &
            vbCrLf & "FROM USAPeriodicRankList" &
            vbCrLf & "WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & "))"
                cmd = New OleDbCommand(strDelete, conSchool, tranObj)
                cmd.ExecuteNonQuery()
            End If
            'deleteing Trial rank List dets
            strDelete = "DELETE USATrialRankListDet.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USATrialRankListDet ON USACourseSubject.CourseSubjectId = USATrialRankListDet.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete Trial rank list
            If getDataTable("SELECT USATrialRankListDet.*" &
           vbCrLf & "FROM (USACoursePart INNER JOIN USATrialRankList ON USACoursePart.CourseId = USATrialRankList.CourseId) INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId" &
           vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))",
                                       conSchool, tranObj).Rows.Count = 0 Then
                ' Same rule for trial rank list headers: delete only once no trial detail rows
                ' remain for the course.
                strDelete = "DELETE USATrialRankList.*" &
            vbCrLf & "FROM USATrialRankList" &
            vbCrLf & "WHERE (((USATrialRankList.CourseId)=" & cboCourse.SelectedValue & "))"
                cmd = New OleDbCommand(strDelete, conSchool, tranObj)
                cmd.ExecuteNonQuery()
            End If

            ' Final assessment data is removed in three steps, assessment, then term, then
            ' overall. The assessment and term deletes both join back through
            ' USACourseFinalOverAll, so that table has to go last.
            strDelete = "DELETE USACourseFinalAssessment.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USACourseFinalTerm.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USACourseFinalOverAll.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseFinalOverAll ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete periodic FinalFinal
            strDelete = "DELETE USAPeriodicAssessmentFinalMarkDet.*" &
            vbCrLf & "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
            ' Periodic final data goes in order mark detail, mark, final. Each delete reaches its
            ' rows through USAPeriodicAssessmentFinal, which is removed last.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USAPeriodicAssessmentFinalMark.*" &
            vbCrLf & "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USAPeriodicAssessmentFinal.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) In (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete Periodic
            strDelete = "DELETE  USASubSubjectToolMarkEntryDet.*" &
            vbCrLf & "FROM (((USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectToolMarkEntryDet ON USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId = USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId " &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Sub-subject mark entry data goes deepest first: tool mark details, then trial mark
            ' details, then entry-by rows, then the entries themselves. All of these are reached
            ' through USASubSubjectTrialMarkEntry.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE  USASubSubjectTrialMarkEntryDet.*" &
            vbCrLf & "FROM ((USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USASubSubjectTrialEntryBy.*" &
            vbCrLf & "FROM ((USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE  USASubSubjectTrialMarkEntry.*" &
            vbCrLf & "FROM (USASubjectMaster INNER JOIN ((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()


            'delete trial mark entry
            strDelete = "DELETE USACriteriaMarkEntryDet.*" &
            vbCrLf & "FROM USATrialMarkEntryDet INNER JOIN (((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAToolMarkEntryDet ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) INNER JOIN USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Trial mark entry data goes criteria marks, tool marks, trial mark details, entry-by,
            ' then the entries. The first two statements need USATrialMarkEntryDet in their joins,
            ' so it stays until they have run.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USAToolMarkEntryDet.*" &
            vbCrLf & "FROM USATrialMarkEntryDet INNER JOIN ((((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAToolMarkEntryDet ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USATrialMarkEntryDet.*" &
            vbCrLf & "FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USATrialEntryBy.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USATrialMarkEntry INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USATrialMarkEntry.*" &
            vbCrLf & "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USATrialMarkEntry ON USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete Upload mark
            strDelete = "DELETE USAUploadMark.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (Divisions INNER JOIN USAUploadMark ON Divisions.DivisionId = USAUploadMark.DivisionId) ON USACourseSubject.CourseSubjectId = USAUploadMark.CourseSubjectId" &
            vbCrLf & "WHERE (((Divisions.CourseID)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Uploaded marks are matched by course through Divisions.CourseID, and by part and
            ' subject through the CourseSubjectId join.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete final tool setting
            strDelete = "DELETE USACourseFinalSettingDet.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Final settings go detail first, then header, because the detail delete joins through
            ' USACourseFinalSetting.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USACourseFinalSetting.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete tool setting for veriod
            strDelete = "DELETE USACoursePeriodicAssessmentDet.*" &
            vbCrLf & "FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId" &
            vbCrLf & "WHERE (((USACoursePeriodicAssessment.CourseId)=" & cboCourse.SelectedValue & ")) "
            ' Periodic assessment settings are removed for the whole course, whatever part and
            ' subjects are chosen, with details first and then headers.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USACoursePeriodicAssessment.*" &
            vbCrLf & "FROM USACoursePeriodicAssessment" &
            vbCrLf & "WHERE (((USACoursePeriodicAssessment.CourseId)=" & cboCourse.SelectedValue & "))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete zone,region,block etc
            strDelete = "DELETE USACourseSubSubjectTrialTool.*" &
            vbCrLf & "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Sub-subject trial tools go before the sub-subject trials they join through.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USACourseSubSubjectTrial.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId " &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'deleting trial tool settings-staraing
            'delete tool settings for trial
            strDelete = " DELETE USACourseSubjectToolCriteria.*" &
            vbCrLf & "FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId" _
            & vbCrLf & "     WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Tool criteria go before trial tools, and trial tools go before the trials removed
            ' further down. All three deletes join through USACourseSubjectTrial.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USACourseSubjectTrialTool.*" &
            vbCrLf & "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" _
            & vbCrLf & " WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USAStudentOptions.*" &
            vbCrLf & "FROM USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" _
            & vbCrLf & " WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Student options for the selected course subjects.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete final sub subject
            strDelete = "DELETE USAUserPowerFinalSubSubject.*" &
            vbCrLf & "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in(" & cboSubject.Tag & ")))"
            ' The three child tables of USAUserPowerFinal are cleared by FinalId before
            ' USAUserPowerFinal itself, since each child delete joins through it.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete final tool
            strDelete = "DELETE USAUserPowerFinalTool.*" &
            vbCrLf & "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in(" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'delete final Option
            strDelete = "DELETE USAUserPowerFinalOption.*" &
            vbCrLf & "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in(" & cboSubject.Tag & ")))"
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            ' delete final
            strDelete = "DELETE USAUserPowerFinal.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId" &
            vbCrLf & "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in(" & cboSubject.Tag & ")))"
            ' USAUserPowerFinal rows go only after all three child tables are cleared.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            strDelete = "DELETE USACourseSubjectTrial.*" &
            vbCrLf & "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" _
            & vbCrLf & " WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Trials go after every tool, criteria, trial mark and final setting delete above,
            ' because those joins pass through USACourseSubjectTrial or
            ' USACourseSubjectAssessment.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'assessment
            strDelete = "DELETE USACourseSubjectAssessment.*" &
            vbCrLf & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" _
            & vbCrLf & " WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & cboPart.SelectedValue & ") AND ((USACourseSubject.SubjectId) in (" & cboSubject.Tag & ")))"
            ' Assessments are removed last among the subject-level tables, because most deletes
            ' above join through them.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
            'average MAP
            strDelete = "DELETE USATabulationMethod.*" &
            vbCrLf & "FROM USATabulationMethod" &
            vbCrLf & "WHERE ((USATabulationMethod.CourseId)=" & cboCourse.SelectedValue & ")"
            ' The tabulation method is keyed on the course only, so it is cleared for the whole
            ' course, the same scope isExistInSettings uses when it checks for it.
            cmd = New OleDbCommand(strDelete, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Shows the wait cursor while init fills the combos. The cursor is reset on both the success
    ''' and error paths, so a failed query does not leave it stuck.
    ''' </summary>
    Private Sub frmDeleteSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            Call init()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub
    
    ''' <summary>
    ''' Refills the part list, then the subject list, when the course changes.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' ActiveControl can be Nothing while the form is still loading, and reading .Name then
            ' would throw. It is checked first for that reason.
            If IsNothing(Me.ActiveControl) = False Then
                ' Reacts only when cboCourse itself is active, so selection changes raised by code
                ' rebinding its DataSource while another control has focus do not start a refill.
                ' Nothing and -99999 are skipped so that no query is built from an empty course.
                If (Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing And cboCourse.SelectedValue <> -99999) Then
                    Call fillPart()
                    Call fillSubject()
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the subject list when the part changes, under the same active-control rule as the
    ''' course handler. It also requires that a course other than -99999 is set.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) = False Then
                If (Me.ActiveControl.Name = "cboPart" And cboCourse.SelectedValue <> -99999 And cboPart.SelectedValue <> -99999) Then
                    Call fillSubject()
                End If
            End If
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Runs validation, asks for confirmation, then runs every delete in one transaction on
    ''' conSchool. The transaction commits only if all statements succeed.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tranOBJ As OleDbTransaction
        ' tranStarted records whether BeginTransaction has happened, so the Catch block never
        ' calls Rollback on a transaction that was never opened.
        Dim tranStarted As Boolean = False
        Try
            ' isValidDelete must run before delete: its existence checks are what set
            ' cboSubject.Tag, and delete builds every filter from that Tag.
            If isValidDelete() = True Then
                If uMsgBoxDelete(cnstFormCaption, "Settings from RALLEREL") Then
                    Me.Cursor = Cursors.WaitCursor
                    ' The transaction starts only after the user confirms, so cancelling the
                    ' prompt leaves no transaction open on the shared connection.
                    tranOBJ = conSchool.BeginTransaction
                    tranStarted = True
                    Call delete(tranOBJ)
                    tranOBJ.Commit()
                    Call uMsgI("Deleted Successfully")
                    ' The flag is cleared after Commit, so an exception thrown later by the
                    ' message box or refreshForm does not try to roll back a committed
                    ' transaction.
                    tranStarted = False
                    ' Refreshing empties the part and subject lists and clears the checkbox, so
                    ' the next delete needs a fresh selection.
                    Call refreshForm()
                    Me.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            ' Any failure inside delete rolls back every statement run so far, leaving the
            ' database as it was before the click.
            If tranStarted = True Then tranOBJ.Rollback()
            Me.Cursor = Cursors.Default
            Call errorTrap(ex.Message, "")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus forward through the input chain. Once cboPart has focus, its own changes
    ''' count as user-driven for cboPart_SelectedIndexChanged.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboPart.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter on the part combo moves focus to the subject combo.
    ''' </summary>
    Private Sub cboPart_KeyDown(sender As Object, e As KeyEventArgs) Handles cboPart.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter on the subject combo moves focus to the mark-entry checkbox.
    ''' </summary>
    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkbxMarkEntryDelete.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter on the checkbox moves focus to the Delete button, which is the end of the keyboard
    ''' chain.
    ''' </summary>
    Private Sub chkbxMarkEntryDelete_KeyDown(sender As Object, e As KeyEventArgs) Handles chkbxMarkEntryDelete.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnDelete.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Resets the form through refreshForm. Any error goes to errorTrap instead of being thrown
    ''' from the click handler.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Call refreshForm()
        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. Any exception raised while closing is passed to errorTrap.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()

        Catch ex As Exception
            Call errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
