' Builds the cascading filter lists of a mark-upload form. The user, course, part, assessment
' type, term and trial combos are each filled from a database query through ucboFillBySort, and
' each query reads the selections already made in the combos filled before it. refreshForm resets
' the form's state and calls initCombo, which fills the lists in that dependent order; it then
' sets the check box from a stored form option and sets whether btnCancel is enabled. existTerm
' and existTrial reload the later lists when the chosen assessment, term and trial have no
' matching subject-trial row, and isValidUpload checks that part, assessment, term and trial are
' all chosen.
Imports System.Data.OleDb
Imports eSSOnline.clsESSData
Imports RALLEREL.clsRallerelData
Imports Amazon.S3
Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets handlers in this class attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents lblUser As Label
    Friend WithEvents lblPer As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents pgbUpldMrk As ProgressBar
    Friend WithEvents cboUser As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cboCourse As ComboBox
    Friend WithEvents label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents cboPart As ComboBox
    Friend WithEvents cboTerm As ComboBox
    Friend WithEvents cboAssessment As ComboBox
    Friend WithEvents cboTrial As ComboBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents chkAvoidStudents As CheckBox
    Friend WithEvents GroupBox1 As GroupBox

    ''' <summary>
    ''' getSubjectDetails both assigns this table and returns it, so the field always holds the most
    ''' recent unfiltered subject-trial load.
    ''' </summary>
    Dim dt As DataTable

    ''' <summary>
    ''' refreshForm resets this to -1 on every refresh.
    ''' </summary>
    Dim courseSubSubjectTrialId As Integer
    ''' <summary>
    ''' refreshForm sets this to False before it calls isEnableRemove, so right after a refresh only
    ''' the user selection decides btnCancel's state.
    ''' </summary>
    Dim isKeyAll As Boolean

#Region "Enable Disable Remove"

    ''' <summary>
    ''' btnCancel is disabled only when the user combo holds -9999 and isKeyAll is False. Any other
    ''' user value, or isKeyAll True, enables it. VB's And does not short-circuit, so both
    ''' conditions are always evaluated.
    ''' </summary>
    Private Sub isEnableRemove()

        If cboUser.SelectedValue = -9999 And Not isKeyAll Then

            btnCancel.Enabled = False

        Else

            btnCancel.Enabled = True

        End If

    End Sub
#End Region

#Region "Init and Form Related"

    Private Sub init()
        initForm()
        refreshForm()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    Private Sub refreshForm()

        ' The combos are filled first so that cboUser.Select and isEnableRemove below work on
        ' populated lists.
        initCombo()
        cboUser.Select()

        courseSubSubjectTrialId = -1

        pgbUpldMrk.Visible = False

        lblPer.Visible = False
        lblUser.Visible = False

        ' The box is left clear only when the returned option is exactly UnCheck. Any other
        ' returned value checks it.
        If getFormOptions("Avoid_Terminated_Students_Upload", "frmMarkEntryUpload", "UnCheck") = "UnCheck" Then
            chkAvoidStudents.Checked = False
        Else
            chkAvoidStudents.Checked = True
        End If
        isKeyAll = False
        isEnableRemove()

    End Sub

#End Region

#Region "Initialize Combo Boxes"

    ''' <summary>
    ''' The order of these calls is required. fillPart reads the course, fillAssessment reads the
    ''' course and part, fillTerm reads the course, assessment and part, and fillTrial reads all
    ''' four. Moving a call would build a list from a stale or unfilled selection.
    ''' </summary>
    Private Sub initCombo(Optional wMsg As String = "")

        fillUser()
        fillCourse()
        fillPart()
        fillAssessment()
        fillTerm()
        fillTrial()

    End Sub

    Private Sub fillUser()
        cboUser.DataSource = Nothing
        ' Users whose UserPowerID is 1 are left out. The literal 1 is appended to the condition
        ' text.
        ucboFillBySort("UserID", "Name", "Users where UserPowerID<>" & 1, cboUser, conReg, True, False, False, _
                            False, False, "2", "Asc", "", Nothing)
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing

        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, False, False, _
                           False, False, "2", "Asc", "CourseOrder", Nothing)

    End Sub

    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        Dim wStr As String = String.Empty
        Dim oCmd As New OleDbCommand
        If cboCourse.SelectedValue = -9999 Then
            ' When the course is -9999, no CourseId filter is applied. DISTINCT is needed because
            ' the join to USACoursePart returns one row for each course a part belongs to. Both
            ' branches limit the parts to the three ids gcnstPart1Id, gcnstPart2Id and
            ' gcnstPart3Id.
            ucboFillBySort("DISTINCT USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE USAPartMaster.PartId In (" & gcnstPart1Id & "," & gcnstPart2Id & "," & gcnstPart3Id & ")", cboPart, conSchool, False, False, True, _
                       False, False, "2", "Asc", "PartOrder", Nothing)
        Else
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId " & _
                           "WHERE CourseId=" & cboCourse.SelectedValue & " And USAPartMaster.PartId In (" & gcnstPart1Id & "," & gcnstPart2Id & "," & gcnstPart3Id & ")", cboPart, conSchool, False, False, True, _
                       False, False, "2", "Asc", "PartOrder", Nothing)
        End If

    End Sub

    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()

        ' When the part is -99999, the query uses WHERE 1=2, which matches no row, so the
        ' assessment list is empty. The early exit skips the other queries.
        If cboPart.SelectedValue = -99999 Then
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, _
                         False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If

        ' Assessments are reached through the chain course part, course subject, course subject
        ' assessment, assessment. With a course chosen, both CourseId and PartId filter the chain;
        ' otherwise only PartId does, and DISTINCT collapses the repeats across courses.
        If cboCourse.SelectedValue <> -9999 Then

            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue, cboAssessment, conSchool, False, False, True, _
                         False, False, "2", "Asc", "", Nothing)

            Exit Sub

        End If

        ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) On USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId where  USACoursePart.PartId=" & cboPart.SelectedValue, cboAssessment, conSchool, False, False, True, _
                        False, False, "2", "Asc", "", Nothing)

    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        ' Example: course 5, assessment 3 and part 2 are all set. The first query lists the terms
        ' that have trials for assessment 3 in course 5; the part is checked to be set but is not
        ' a filter in this query. With course -9999, only the assessment filters. With a course
        ' set but the assessment or part at -99999, WHERE 1=2 leaves the list empty.
        If cboCourse.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -99999 And cboPart.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " and USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, _
                       False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If

        If cboCourse.SelectedValue = -9999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue, cboTerm, conSchool, False, False, True, _
                 False, False, "2", "Asc", "", Nothing)

        Else

            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, _
                 False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)

        End If

    End Sub

    Private Sub fillTrial()

        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' There are three cases. When course, assessment and term are all set, the query filters
        ' by course, assessment, term and part. When the course is -9999 and a part is set, only
        ' the course filter is dropped. Anything else gets WHERE 1=2 and an empty list. In the
        ' first case the part is not compared with -99999, so its current value goes into the
        ' query as it stands.
        If cboCourse.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -99999 And cboTerm.SelectedValue <> -99999 Then

            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue, cboTrial, conSchool, False, False, True, _
                False, False, "2", "Asc", "", Nothing)
        ElseIf cboCourse.SelectedValue = -9999 And cboPart.SelectedValue <> -99999 Then

            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue, cboTrial, conSchool, False, False, True, _
              False, False, "2", "Asc", "", Nothing)

        Else

            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", cboTrial, conSchool, False, False, True, _
               False, False, "2", "Asc", "", Nothing)

        End If

    End Sub

#End Region

#Region "Check Validation"

    ''' <summary>
    ''' Reloads the dependent lists after a change. If some subject-trial row has the chosen
    ''' assessment and term, only the trial list is refilled, and only when no such row also has the
    ''' chosen trial. If no row has that assessment and term, the term list and then the trial list
    ''' are refilled, in that order, because fillTrial reads cboTerm.
    ''' </summary>
    Private Sub existTerm()

        Dim dtSubjects As New Data.DataTable

        dtSubjects = getSubjectDetails()

        If dtSubjects.Select(" AssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue).Count > 0 Then

            If dtSubjects.Select(" AssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue).Count <= 0 Then

                fillTrial()
            End If

        Else

            fillTerm()
            fillTrial()

        End If

    End Sub

    ''' <summary>
    ''' Narrower than existTerm: it refills only the trial list, and only when no subject-trial row
    ''' matches the chosen assessment, term and trial together.
    ''' </summary>
    Private Sub existTrial()

        Dim dtSubjects As New Data.DataTable


        dtSubjects = getSubjectDetails()
        If dtSubjects.Select(" AssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue).Count <= 0 Then

            fillTrial()

        End If

    End Sub

    ''' <summary>
    ''' Loads every assessment-trial pairing across all course subjects with no WHERE clause. The
    ''' callers then filter the rows in memory with DataTable.Select, and each call queries the
    ''' database again.
    ''' </summary>
    Private Function getSubjectDetails() As Data.DataTable
        Dim wStr = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, " &
       "CourseSubjectId, AssessmentId, TermId, TrialId, MaxMark, CourseSubjectTrialId " &
       "FROM  USACourseSubjectAssessment INNER JOIN " &
       "USACourseSubjectTrial ON " &
       "USACourseSubjectAssessment.CourseSubjectAssessmentId = " &
       "USACourseSubjectTrial.CourseSubjectAssessmentId "

        dt = getDataTable(wStr, conSchool, Nothing)
        Return dt
    End Function

    ''' <summary>
    ''' Checks part, assessment, term and trial in that order. At the first one still at -99999 it
    ''' shows a message, moves focus to that combo and returns False, which points the user at the
    ''' earliest missing choice. The user and course combos are not checked.
    ''' </summary>
    Private Function isValidUpload()

        If cboPart.SelectedValue = -99999 Then
            uMsgE(" Select Part")
            cboPart.Focus()
            Return False
        ElseIf cboAssessment.SelectedValue = -99999 Then
            uMsgE(" Select Assessment Type")
            cboAssessment.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            uMsgE(" Select Term")
            cboTerm.Focus()
            Return False

        ElseIf cboTrial.SelectedValue = -99999 Then
            uMsgE(" Select Assessment")
            cboTrial.Focus()
            Return False
        End If

        Return True

    End Function

#End Region

End Class
