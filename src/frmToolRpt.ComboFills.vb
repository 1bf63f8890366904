' Builds the filter combos, result grid and course-subject query behind the mark-entry report
' form. The fill routines form a cascade. Course drives part and division, part and course drive
' subject, subject drives assessment, assessment drives term, and term drives trial. Each fill
' clears its combo first and then checks the upstream SelectedValue codes. It queries matching
' rows, or runs a WHERE 1=2 query that returns no database rows when a needed choice is -99999. A
' value of -9999 widens the query to every listed subject or trial. fillCourseSubject reads the
' Tag id lists held by cboAssessment and cboTrial, so getTrialId must have set cboTrial.Tag first.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Reporting.WinForms
Imports System.Drawing.Imaging
Partial Public Class frmToolRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the whole form: combos, grid and settings come first, then the send/email controls
    ''' and cached selection strings, the student table and the stored course-subject-trial id.
    ''' Printing stays disabled until something re-enables it.
    ''' </summary>
    Private Sub refreshForm()
        initCombo("")
        initGrid()
        initSet()
        chkSelectAll.Checked = False
        tbSendSms.Visible = False
        chkEmail.Visible = False
        smsTabRefresh()
        Me.StrAssessement = "NO"
        Me.StrDivision = ""
        Me.StrCourse = ""
        Me.StrTerm = ""
        Me.StrTrail = ""
        Me.StrPart = ""
        Me.StrSubject = ""
        dtStud.Clear()
        courseSubjectTrialId = -1

        ' The admission-number checkbox is restored from the per-form setting that
        ' saveForm_Settings writes under the same key; a stored 1 ticks it, and anything else
        ' clears it.
        If getFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", conReg, Nothing) = 1 Then
            chkAdmission.Checked = True
        Else
            chkAdmission.Checked = False
        End If

        chkGrade.Checked = False
        btnPrint.Enabled = False
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from nothing. A hidden checkbox column is inserted at index 0, then the
    ''' four headers follow it, giving five columns, which is why the width array has five entries
    ''' and columns 2 to 4 are the ones made read-only.
    ''' </summary>
    Private Sub initGrid()
        dgvToolMarkEntryRpt.Rows.Clear()
        dgvToolMarkEntryRpt.Columns.Clear()

        Dim chkbox As New DataGridViewCheckBoxColumn
        dgvToolMarkEntryRpt.Columns.Insert(0, chkbox)
        dgvToolMarkEntryRpt.Columns(0).Visible = False

        uDgdfillHeader(dgvToolMarkEntryRpt, {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name"})
        uDgdSetColumnWidthAuto(dgvToolMarkEntryRpt, {0, 0, 1, 0, 9})
        udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, {3, 4})
        udgdColumnAlign(dgvToolMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, {2})
        udgdColumnNotSortable(dgvToolMarkEntryRpt, {1, 3, 4, 2})
        With dgvToolMarkEntryRpt
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' Columns 2, 3 and 4 are locked, so only the hidden checkbox column and column 1 stay
            ' editable.
            .Columns(2).ReadOnly = True
            .Columns(3).ReadOnly = True
            .Columns(4).ReadOnly = True
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            .ColumnHeadersHeight = 18
        End With
        initGridColor()
    End Sub

    ''' <summary>
    ''' Pre-fills 25 blank rows with alternating backgrounds (row 0 white, row 1 light grey-green,
    ''' row 2 white, and so on), then removes the selection and current cell so no row shows as
    ''' highlighted on an empty grid.
    ''' </summary>
    Private Sub initGridColor()
        With Me.dgvToolMarkEntryRpt
            .Rows.Add(25)
            For i As Integer = 0 To .Rows.Count - 1
                If i Mod 2 = 0 Then
                    .Rows(i).DefaultCellStyle.BackColor = Color.White
                Else
                    .Rows(i).DefaultCellStyle.BackColor = Color.FromArgb(234, 239, 238)
                End If
            Next
            .ClearSelection()
            .CurrentCell = Nothing
        End With
    End Sub
    ''' <summary>
    ''' Returns one row per course-subject trial for the chosen term, joined across subject,
    ''' assessment and trial masters, ordered by subject SlOrder, then assessment short name, then
    ''' trial name. The WHERE text starts as 1 = 1 so every condition can be appended with a leading
    ''' And.
    ''' </summary>
    Private Function fillCourseSubject() As DataTable
        Dim str As String = " 1 = 1"
        Dim subject As String = ""
        ' A specific subject filters on its id; -9999 instead collects every combo item from index
        ' 1 onward, skipping the first entry. For example, items with Ids 3 and 4 at positions 1
        ' and 2 give IN (3,4), with no trailing comma because the last item is appended without
        ' one.
        If cboSubject.SelectedValue <> -9999 Then
            str &= " And USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue
        Else
            For i As Integer = 1 To cboSubject.Items.Count - 1 Step 1
                Dim cboS As DataRowView = DirectCast(cboSubject.Items(i), DataRowView)
                If i <> cboSubject.Items.Count - 1 Then subject &= cboS("Id") & ","
                If i = cboSubject.Items.Count - 1 Then subject &= cboS("Id")
            Next
            str &= " And USACourseSubject.CourseSubjectId IN (" & subject & ")"
        End If
        ' Both -9999 and -9998 fall back to the comma-separated id list kept in the combo's Tag;
        ' any other value filters on that single id.
        If cboAssessment.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -9998 Then
            str &= " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue
        Else
            str &= " And USACourseSubjectAssessment.AssessmentId IN (" & cboAssessment.Tag & ")"
        End If
        ' Same rule for trials: cboTrial.Tag is filled by getTrialId, which therefore has to run
        ' before this method whenever the trial combo holds -9999 or -9998.
        If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
            str &= " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
        Else
            str &= " And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
        End If
        Dim dt As DataTable = getDataTable("SELECT USACourseSubject.CourseSubjectId, USACourseSubjectTrial.CourseSubjectTrialId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectTrial.MaxMark, USATrialMaster.TrialName," &
                                 "USACourseSubjectAssessment.AssessmentId, USAAssessmentMaster.AssessmentName,USAAssessmentMaster.AssessmentShort,USACourseSubjectTrial.TrialId As STrialId,USACourseSubject.SlOrder,USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder" & vbCrLf &
                                "FROM USAAssessmentMaster INNER JOIN (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where " & str & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue &
                                 " Order by USACourseSubject.SlOrder,USAAssessmentMaster.AssessmentShort,USATrialMaster.TrialName", conSchool, Nothing)
        Return dt
    End Function

    ''' <summary>
    ''' Writes the trial filter into cboTrial.Tag for fillCourseSubject to read. Tag is blanked
    ''' first so no earlier list survives.
    ''' </summary>
    Private Sub getTrialId()
        cboTrial.Tag = ""
        ' -9999 joins the Ids of items 1 onward with ", ". For example, items with Ids 5, 7 and 9
        ' give the Tag "5, 7, 9", with the first Id written without a separator.
        If cboTrial.SelectedValue = -9999 Then
            For i As Integer = 1 To cboTrial.Items.Count - 1 Step 1
                If i = 1 Then
                    Dim cboG As DataRowView = DirectCast(cboTrial.Items(i), DataRowView)
                    cboTrial.Tag = cboG("Id").ToString
                Else
                    Dim cboG As DataRowView = DirectCast(cboTrial.Items(i), DataRowView)
                    cboTrial.Tag += (", " & cboG("Id").ToString)
                End If

            Next
        ElseIf cboTrial.SelectedValue = -9998 Then
            ' -9998 takes its id list from customCourseId rather than from the combo items.
            cboTrial.Tag = customCourseId
        Else
            cboTrial.Tag = cboTrial.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Looks up the grade band that contains the given percentage by filtering the getGrade table
    ''' on MinPercentage &lt;= percent &lt;= MaxPercentage, both ends inclusive. For example, "72.5"
    ''' matches a band with a minimum of 70 and a maximum of 79.99. The percentage is spliced into
    ''' the filter text, so it must be a plain numeric string.
    ''' </summary>
    Private Function findGrade(percent As String) As String
        Dim grade As String
        Dim dtG As DataTable = getGrade(Nothing)
        Dim rowG() As DataRow = dtG.Select("MinPercentage<=" & percent & " And MaxPercentage>=" & percent)
        ' When several bands overlap, the first returned row wins; when none matches, grade is
        ' never assigned and the function returns Nothing.
        If rowG.Count > 0 Then
            grade = rowG(0)("GradeName")
        End If
        Return grade
    End Function

    ''' <summary>
    ''' Stores the admission-number checkbox as 1 or 0 under the same key that refreshForm reads, so
    ''' the choice carries over to the next load. Any failure is reported through errorTrap instead
    ''' of being raised.
    ''' </summary>
    Private Sub saveForm_Settings()
        Try
            If chkAdmission.Checked Then
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 1, conReg, Nothing)
            Else
                SaveFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", 0, conReg, Nothing)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' Lists the distinct terms that have trials for the chosen course and assessment, sorted by
    ''' TermOrder. A specific subject also filters on that course-subject id.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' And does not short-circuit, so every SelectedValue here is evaluated and compared even
        ' after an earlier test fails.
        If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " and USACoursePart.CourseId=" & cboCourse.SelectedValue & " and USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        ElseIf cboSubject.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " and USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ' Any other state, such as no course or assessment chosen, runs a 1=2 query, so the
            ' combo gets no database rows.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists the parts linked to the chosen course in PartOrder; without a course, the 1=2
    ''' condition yields no parts.
    ''' </summary>
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        If cboCourse.SelectedValue <> -99999 Then
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseId=" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        Else
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE 1=2" & cboCourse.SelectedValue, cboPart, conSchool, False, False, True, False, False, "2", "Asc", "PartOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists the chosen course's divisions by SlOrder. A -99999 or Nothing course value selects the
    ''' empty 1=2 query instead.
    ''' </summary>
    Private Sub fillDivision()
        CboDivison.DataSource = Nothing
        CboDivison.Items.Clear()
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Lists the distinct course subjects for the chosen course and part, ordered by the course
    ''' subject's SlOrder. Unlike the other fills, this call passes True as its first flag. The else
    ''' branch keeps the same joins but forces 1=2 with no sort column.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        If cboPart.SelectedValue <> -99999 And cboCourse.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & cboPart.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        Else
            ucboFillBySort("USACourseSubject.CourseSubjectId", " USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists the distinct assessments, by short name, for the chosen course, part and subject.
    ''' </summary>
    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        If cboCourse.SelectedValue <> -99999 And cboPart.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubject.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue, cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Without a usable course, part or subject, the 1=2 query leaves the combo with no
            ' database rows.
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists the distinct trials for the chosen course, assessment, term and subject. It depends on
    ''' fillTerm having run, because the term value is part of every non-empty branch.
    ''' </summary>
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' getSubjectId runs before the branch test. The all-subjects branch below splices
        ' cboSubject.Tag into an IN list, so that Tag must already hold comma-separated ids at
        ' this point.
        getSubjectId()
        If cboCourse.SelectedValue <> -99999 And cboAssessment.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf cboSubject.SelectedValue = -9999 Then
            ' For -9999, trials from any of the subjects listed in cboSubject.Tag are returned,
            ' still limited by course, assessment and term.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubject.CourseSubjectId in (" & cboSubject.Tag & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Any other state returns no trials through the 1=2 condition.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
End Class
