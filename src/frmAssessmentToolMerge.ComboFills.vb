' Fills and resets the lookup combo boxes of the assessment tool merge form from the school
' connection conSchool. init resets the form through refreshForm, which rebuilds the combos via
' initCombo and clears the mark fields, radio buttons and shared counters. Each fill method clears
' its combo and refills it through ucboFillBySort, using the current course, subject, term, tool,
' assessment or division selection. The subject-based fills call SelectedSubjectsIds before they
' read the shared subjectIds string. When a needed selection equals -99999, or subjectIds is
' empty, the fill uses a query ending in WHERE 1=2, which matches no rows and leaves the combo
' empty.
Imports RALLEREL.mdlConnection
Imports RALLEREL.mdlCombo
Imports RALLEREL.mdlStart
Imports RALLEREL.mdlGeneral

Partial Public Class frmAssessmentToolMerge
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs refreshForm before customok and listLoad, so both calls start from rebuilt combos and
    ''' zeroed counters.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
        customok()
        listLoad()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Returns the form to its starting state: combos are rebuilt first, then mark, radio-button,
    ''' average, progress and counter state is cleared.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        cboCourse.Select()

        chklbTrial.DataSource = Nothing
        txtMaxMark.Enabled = False
        txtMaxMark.Text = ""
        ' MaxMark, Count, countSub, subjectIds, ToolEntryDone, TotalStudCount and IncstudCnt are
        ' form-level state shared with other methods, so each reset zeroes or empties all of them.
        MaxMark = 0
        RefreshRbBrn()
        Count = 0
        dtpDate.Value = gTranDate
        pnlCustom.Visible = False

        ' Re-enables every selection and action control listed here on each reset.
        uEnableControls(True, cboCourse, cboSubject, cboTerm, btnClose, btnGenerate, cboDivison, cboAssessment, chklbTrial, rbBest, rbtAverage, rbtAvgofBest, txtAvgBest, cboAssessPromo, cboTrial, cboTeacher, dtpDate, btnPopupTeacher)
        lblAvgBest.Visible = False
        txtAvgBest.Enabled = False
        countSub = 0
        subjectIds = ""
        ToolEntryDone = 0

        txtMaxMark.Visible = False
        LaMaxMark.Visible = False

        ProgressBar1.Visible = False
        TotalStudCount = 0
        IncstudCnt = 0

        ' Generate ends up enabled only when isActionAvailable grants the save action for this
        ' form's caption, whatever uEnableControls set above.
        btnGenerate.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
    End Sub
    ''' <summary>
    ''' Unchecks and disables all three merge-method radio buttons, hides the average-of-best input,
    ''' and resets each button to a regular 10-point font.
    ''' </summary>
    Private Sub RefreshRbBrn()
        rbBest.Checked = False
        rbtAverage.Checked = False
        rbtAvgofBest.Checked = False
        rbBest.Enabled = False
        rbtAverage.Enabled = False
        rbtAvgofBest.Enabled = False

        lblAvgBest.Visible = False
        txtAvgBest.Enabled = False
        txtAvgBest.Text = ""

        rbBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        rbtAverage.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
        rbtAvgofBest.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
    End Sub

    ''' <summary>
    ''' Course and teacher get real rows. Division, term, subject and trial get WHERE 1=2 queries,
    ''' so they stay empty until a course or subject is chosen. The option, assessment and tool
    ''' lists go through their own fill methods, which check the current selections.
    ''' </summary>
    Private Sub initCombo()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

        cboDivison.DataSource = Nothing
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        cboTerm.DataSource = Nothing
        ucboFillBySort("USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)

        cboSubject.DataSource = Nothing
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        fillOptionSubject()

        fillAssessNotPromo()

        fillAssessPromo()

        ' ToolEntryDone is zeroed before fillTool is called without a transaction.
        ToolEntryDone = 0
        fillTool(Nothing)


        cboTrial.DataSource = Nothing
        ucboFillBySort("distinct USATrialMaster.TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)

        fillTeacher()
    End Sub

    ''' <summary>
    ''' Lists assessments that count toward promotion (ConsiderPromotion matches strSQL("Y")) and
    ''' that have trials using the selected tool in the selected term for the selected subjects.
    ''' </summary>
    Private Sub fillAssessPromo()
        cboAssessPromo.DataSource = Nothing
        cboAssessPromo.Items.Clear()
        SelectedSubjectsIds()
        ' For a String, subjectIds <> Nothing is False for both Nothing and "" in VB. VB's And
        ' also evaluates every operand, so cboTool.SelectedValue is compared even when no subject
        ' is chosen.
        If cboSubject.SelectedValue <> -99999 And cboTool.SelectedValue <> -99999 And subjectIds <> Nothing Then
            ' Example: with subjectIds "12,15", tool 3 and term 2, the filter becomes
            ' CourseSubjectId In (12,15), ToolId In (3) and TermId=2. DISTINCT removes the repeats
            ' that the joins through several trials and tools produce.
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "USAAssessmentMaster.AssessmentShort",
                               "USAToolMaster INNER JOIN (((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId
                            WHERE (((USACourseSubjectAssessment.ConsiderPromotion)=" & strSQL("Y") & ") AND ((USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & ")) AND ((USACourseSubjectTrialTool.ToolId) In (" & cboTool.SelectedValue & "))  AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))",
                               cboAssessPromo, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort",
                               "USAAssessmentMaster WHERE 1=2",
                               cboAssessPromo, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Same join as fillAssessPromo, but it keeps assessments whose ConsiderPromotion matches
    ''' strSQL("N") and applies no tool filter.
    ''' </summary>
    Private Sub fillAssessNotPromo()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        SelectedSubjectsIds()
        If cboSubject.SelectedValue <> -99999 And subjectIds <> Nothing Then
            ucboFillBySort("DISTINCT USAAssessmentMaster.AssessmentId", "USAAssessmentMaster.AssessmentShort",
                               " ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
            WHERE (((USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & ")) AND ((USACourseSubjectAssessment.ConsiderPromotion)=" & strSQL("N") & ")  AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort",
                               "USAAssessmentMaster WHERE 1=2",
                               cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists only staff whose TeachingStaff flag is nonzero.
    ''' </summary>
    Private Sub fillTeacher()
        cboTeacher.DataSource = Nothing
        cboTeacher.Items.Clear()
        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboTeacher, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
    End Sub
    ''' <summary>
    ''' Example: course 5 gives Divisions where CourseID=5. A course value that is -99999 or Nothing
    ''' falls to the empty WHERE 1=2 list instead.
    ''' </summary>
    Private Sub fillDivision()
        cboDivison.DataSource = Nothing
        If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
            ucboFillBySort("DivisionID", "Description", "Divisions where CourseID=" & cboCourse.SelectedValue, cboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Live rows are keyed by CourseSubjectId, not SubjectId, because fillOptionSubject looks up
    ''' USACourseSubject by cboSubject.SelectedValue. The list only takes subjects of the course
    ''' part whose PartId is gcnstPart1Id.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("CourseSubjectId", "SubjectName", "USACoursePart INNER JOIN (USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId WHERE PartId=" & gcnstPart1Id & " AND CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Either -99999 or -9999 in the subject combo counts as no subject here, and the option combo
    ''' is then emptied and disabled.
    ''' </summary>
    Private Sub fillOptionSubject()
        cboOption.DataSource = Nothing
        If cboSubject.SelectedValue = -99999 Or cboSubject.SelectedValue = -9999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            cboOption.Enabled = False
            lblOptionMandatory.Visible = False
        Else
            ' The subquery maps the chosen CourseSubjectId back to its SubjectId. Only a subject
            ' with SubjectStatus 'O' fills cboOption from USAStudentOptions, enables it and shows
            ' the mandatory label; any other subject leaves the option list empty.
            If isExistingRecord("USASubjectMaster", " USASubjectMaster.SubjectStatus='O' AND SubjectId=(SELECT SubjectId FROM USACourseSubject WHERE CourseSubjectId=" & cboSubject.SelectedValue & ")", Nothing) Then
                ucboFillBySort("DISTINCT USASubjectMaster.SubjectId", "SubjectName", "USAStudentOptions INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId WHERE USAStudentOptions.CourseSubjectId=" & cboSubject.SelectedValue, cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                cboOption.Enabled = True
                lblOptionMandatory.Visible = True
            Else
                ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboOption, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
                cboOption.Enabled = False
                lblOptionMandatory.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists each term that has at least one trial for a subject in the chosen course's
    ''' gcnstPart1Id part, ordered by TermOrder.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' tranObj is passed to both getDataTable and ucboFillBySort, so a caller inside a transaction
    ''' can run these reads on that transaction.
    ''' </summary>
    Private Sub fillTrialsInCmbo(Optional ByVal tranObj As OleDb.OleDbTransaction = Nothing)
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        SelectedSubjectsIds()

        ' Needs a term, a promotion assessment, a division and at least one selected subject.
        ' Otherwise the trial list is left empty.
        If cboTerm.SelectedValue <> -99999 And cboAssessPromo.SelectedValue <> -99999 And cboDivison.SelectedValue <> -99999 And subjectIds <> Nothing Then

            Dim dt As New DataTable
            ' Finds the tool-trial pairs that already have a non-null mark for the selected
            ' division, term, tool, promotion assessment and subjects.
            dt = getDataTable("SELECT DISTINCT USAToolMarkEntryDet.CourseSubjectTrialToolId, USACourseSubjectTrial.TrialId
                                                FROM ((((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) INNER JOIN USAToolMarkEntryDet ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId
                                                WHERE (((USACourseSubjectTrialTool.ToolId) In (" & cboTool.SelectedValue & ")) AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessPromo.SelectedValue & ") AND ((USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & ")) AND ((USAToolMarkEntryDet.Mark) Is Not Null) AND ((USATrialEntryBy.DivisionId)=" & cboDivison.SelectedValue & "))", conSchool, tranObj)

            ' When no marks exist yet, every trial of the promotion assessment defined for the
            ' selected subjects is offered, with no term or tool filter.
            If dt.Rows.Count = 0 Then
                Dim sSQL = " USACourseSubjectAssessment INNER JOIN (USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                        WHERE (((USATrialMaster.AssessmentId)=" & cboAssessPromo.SelectedValue & ") AND ((USACourseSubjectAssessment.CourseSubjectId) in (" & subjectIds & ")))"
                ucboFillBySort("distinct USATrialMaster.TrialId", "USATrialMaster.TrialName", sSQL, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", tranObj)

            Else
                ' Joins the TrialId of each marked row with commas and leaves no comma after the
                ' last one. Rows with TrialId 4 and 7 give "4,7".
                Dim trialIds As String = ""
                For i As Integer = 0 To dt.Rows.Count - 1
                    If i <> dt.Rows.Count - 1 Then
                        trialIds = trialIds & dt.Rows(i)("TrialId") & ","
                    Else
                        trialIds = trialIds & dt.Rows(i)("TrialId")
                    End If
                Next

                ' Once marks exist, the list narrows to trials matching the term, tool and
                ' promotion assessment for the single subject in cboSubject, not the whole
                ' subjectIds set. The GROUP BY plus HAVING applies these filters after grouping.
                Dim Sstring = "(USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN ((USATrialMaster INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                                GROUP BY USATrialMaster.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.TermId, USACourseSubjectTrialTool.ToolId, USACourseSubjectAssessment.AssessmentId, USACourseSubject.CourseSubjectId, USACourseSubjectTrial.TrialId
                                HAVING (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrialTool.ToolId)=" & cboTool.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessPromo.SelectedValue & ") AND ((USACourseSubject.CourseSubjectId)=" & cboSubject.SelectedValue & ") )"

                ucboFillBySort("distinct USATrialMaster.TrialId", "USATrialMaster.TrialName", Sstring, cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", tranObj)
            End If
        Else
            ucboFillBySort("distinct TrialId", "TrialName", "USATrialMaster WHERE 1=2",
                            cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", tranObj)
        End If
    End Sub

End Class
