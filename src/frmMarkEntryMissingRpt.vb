' Loads a set of linked filter combo boxes and a report viewer from the school connection, with
' every list filled through ucboFillBySort. init sets the window icon, then refreshForm reloads
' all lists, hides ReportViewer1, focuses cboCourse and unchecks chkbxStudWise. Each fill method
' builds its SQL from the current selections in the combos it depends on, so initCombo must fill
' course first, then division and part, then subject, then term before trial. When the selections
' a query needs are missing or hold -99999, the list is loaded with a WHERE 1=2 query, which
' returns no rows.
Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboPart As System.Windows.Forms.ComboBox
    Friend WithEvents chkbxStudWise As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboTrial As System.Windows.Forms.ComboBox
    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox
    Friend WithEvents cboAssessment As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Its values are USACourseSubject.CourseSubjectId rather than USASubjectMaster.SubjectId,
    ''' because fillSubject stores that column; the term and trial queries filter on the same id.
    ''' </summary>
    Friend WithEvents cboSubject As System.Windows.Forms.ComboBox
    Friend WithEvents cboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ReportViewer1 As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents cboUser As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label

    ''' <summary>
    ''' Sets the window icon once, then resets every filter list and the viewer through refreshForm.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    Private Sub refreshForm()
        initCombo()
        ' The reset hides the viewer, so output from earlier selections is not left on screen
        ' beside the new, reloaded filters.
        ReportViewer1.Visible = False
        cboCourse.Select()

        chkbxStudWise.Checked = False

    End Sub

    ''' <summary>
    ''' Reloads the course list, then each dependent list in order, since every fill reads
    ''' selections already made. fillTerm and fillTrial read cboAssessment as it stands at that
    ''' point, before fillAssessment reloads it.
    ''' </summary>
    Private Sub initCombo(Optional ByVal wMsg As String = "")
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", Me.cboCourse, conSchool, _
                             False, False, True, False, , "2", , "CourseOrder")
        fillDivision()
        fillPart()
        fillSubject()
        fillTerm()
        fillTrial()
        fillAssessment()

        fillUser()

    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ' Divisions are listed only for a course value that is set and not -99999; otherwise the
        ' always-false 1=2 condition gives an empty list.
        If cboCourse.SelectedValue <> -99999L And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, Me.cboDivision, conSchool, _
                                         True, False, False, False, , "2", , "SlOrder")
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", Me.cboDivision, conSchool, _
                                False, False, True, False, , "2", , "SlOrder")
        End If
    End Sub

    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        ' Only a part value of -99999 empties the list; any other part value, together with the
        ' course, selects subjects.
        If cboPart.SelectedValue = -99999L Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", Me.cboSubject, conSchool, _
                         False, False, True, False, , "2", , "")
        Else
            ' DISTINCT removes repeat rows produced by the joins, so each course subject of this
            ' course part appears once, in USACourseSubject.SlOrder.
            ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE USACoursePart.CourseId=" & _
                           Me.cboCourse.SelectedValue & " And USACoursePart.PartId=" & Me.cboPart.SelectedValue, Me.cboSubject, conSchool, _
                           True, False, , , , "2", , "USACourseSubject.SlOrder")
        End If
    End Sub
    Private Sub fillPart()
        cboPart.DataSource = Nothing
        cboPart.Items.Clear()
        If cboCourse.SelectedValue <> -99999L Then
            ' Only parts whose id is one of gcnstPart1Id, gcnstPart2Id or gcnstPart3Id and which
            ' are linked to the course in USACoursePart are listed, in PartOrder. For course 5 the
            ' condition reads CourseId=5 And USAPartMaster.PartId In (the three ids).
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE CourseId=" & cboCourse.SelectedValue & " And USAPartMaster.PartId In (" & gcnstPart1Id & "," & gcnstPart2Id & "," & gcnstPart3Id & ")", Me.cboPart, conSchool, _
                             False, , True, , , "2", , "PartOrder")

        Else
            ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.PartName", "USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId WHERE 1=2" & cboCourse.SelectedValue, Me.cboPart, conSchool, _
                            False, , True, , , "2", , "PartOrder")

        End If
    End Sub

    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        ' This branch needs course, assessment, term and subject all set. Subject must be neither
        ' -99999 nor -9999, and the branch lists the trials defined for that one course subject
        ' under the chosen assessment and term, in TrialOrder.
        If cboCourse.SelectedValue <> -99999L And cboAssessment.SelectedValue <> -99999L And cboCourse.SelectedValue <> Nothing And cboTerm.SelectedValue <> -99999L And cboSubject.SelectedValue <> -99999L And cboSubject.SelectedValue <> -9999L Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue _
                             & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, Me.cboTrial, conSchool, _
                             False, False, True, , , "2", , "USACourseSubjectTrial.TrialOrder")
        ElseIf cboSubject.SelectedValue = -9999L And cboPart.SelectedValue <> -9999L Then
            ' With subject -9999, the subject filter is replaced by a part filter, so trials from
            ' every subject of the part are merged. DISTINCT keeps one row per TrialId, and no
            ' sort column is passed. For example, course 3, assessment 2, term 1 and part 7 list
            ' the trials of all subjects of part 7 in course 3.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue _
                             & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACoursePart.PartId=" & cboPart.SelectedValue, Me.cboTrial, conSchool, _
                             False, False, True, , , "2", , "")
        Else
            ' Any other combination, such as a subject of -99999, loads no rows.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE 1=2", Me.cboTrial, conSchool, _
                            False, False, True, , , "2", , "")

        End If

    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' Terms are taken from the trial rows of the course subject under the chosen assessment,
        ' so a term appears only if at least one trial row uses it; they are ordered by TermOrder.
        If cboCourse.SelectedValue <> -99999L And cboAssessment.SelectedValue <> -99999L And cboSubject.SelectedValue <> -99999L And cboSubject.SelectedValue <> -9999L Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue _
                             & " and USACoursePart.CourseId=" & cboCourse.SelectedValue & " and USACourseSubject.CourseSubjectId=" & cboSubject.SelectedValue, Me.cboTerm, conSchool, _
                             False, , True, , , "2", , "USATermMaster.TermOrder")

        ElseIf cboSubject.SelectedValue = -9999L Then
            ' Subject -9999 drops the subject filter, and no part filter is added. Terms from any
            ' subject of the course under that assessment are listed, with no sort column passed.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where  USACourseSubjectAssessment.AssessmentId=" & cboAssessment.SelectedValue _
                              & " and USACoursePart.CourseId=" & cboCourse.SelectedValue, Me.cboTerm, conSchool, _
                              False, , True, , , "2", , "")

        Else
            ' Otherwise the list is emptied with a query whose 1=2 condition returns no rows.
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", Me.cboTerm, conSchool, _
                              False, , True, , , "2", , "USATermMaster.TermOrder")
        End If
    End Sub

End Class
