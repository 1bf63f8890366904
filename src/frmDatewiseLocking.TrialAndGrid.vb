' Builds the two pieces of the datewise locking form shown here: the trial combo and the locking
' grid. fillTrial reads the course, assessment and term combos and, only when all three hold a
' real selection, loads the trials linked to that combination through mdlCombo.ucboFillBySort on
' conSchool. initGrid lays out the dgvUserPower grid by header position and adds fifteen blank,
' read-only rows for the form to fill.
Partial Public Class frmDatewiseLocking
    Inherits System.Windows.Forms.Form

    Private Sub fillTrial()
        ' The data source is detached first because WinForms refuses Items.Clear on a combo that
        ' is still bound.
        Me.cboTrial.DataSource = Nothing
        Me.cboTrial.Items.Clear()
        ' Each of the three combos must hold a value other than -99999; otherwise the else branch
        ' runs.
        If (Me.cboCourse.SelectedValue IsNot Nothing AndAlso Me.cboCourse.SelectedValue <> -99999L) And (Me.cboAssessment.SelectedValue <> -99999L) And (Me.cboTerm.SelectedValue <> -99999L) Then
                ' Trials come from trial master joined through course part, course subject,
                ' subject assessment and subject trial, and DISTINCT keeps one entry per trial.
                ' For example, course 4, assessment 2 and term 1 lists each trial recorded for any
                ' subject of course 4 under assessment 2 in term 1.
                mdlCombo.ucboFillBySort( _
                    "DISTINCT USACourseSubjectTrial.TrialId", _
                    "USATrialMaster.TrialName", _
                    "USATrialMaster INNER JOIN " & _
                    "((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                    "INNER JOIN " & _
                    "(USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
                    "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                        "On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " & _
                    "WHERE USACoursePart.CourseId=" & Me.cboCourse.SelectedValue & _
                    " And USACourseSubjectAssessment.AssessmentId=" & Me.cboAssessment.SelectedValue & _
                    " And USACourseSubjectTrial.TermId=" & Me.cboTerm.SelectedValue, _
                    cboTrial, conSchool, False, False, True, False, False, 2, "Asc", "", Nothing)
        Else
                ' The same query with WHERE 1=2 can never match, so the combo is refilled through
                ' the same routine but gets no trials.
                mdlCombo.ucboFillBySort( _
                    "DISTINCT USACourseSubjectTrial.TrialId", _
                    "USATrialMaster.TrialName", _
                    "USATrialMaster INNER JOIN " & _
                    "((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                    "INNER JOIN " & _
                    "(USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
                    "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                        "On USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " & _
                    "WHERE 1=2", _
                    cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Column positions follow the header array, starting at 0 with FinalId and ending at 12 with
    ''' Status.
    ''' </summary>
    Private Sub initGrid()
        Me.dgvUserPower.Columns.Clear()
        mdlDataGridView.uDgdfillHeader(Me.dgvUserPower, _
                                       {"FinalId", "DivisionId", "Division", "CourseSubjTrialId", "Subject", "FinalOptId", "OptSubId", _
                                        "Option", "FinalToolId", "ToolId", "Tool", "Date", "Status"})
        ' The weights pair with header positions 0 to 11. Division gets 1.2, Subject 1.5, Option
        ' 2, Tool 3.5 and Date 2, while each id column gets 0.
        mdlDataGridView.uDgdSetColumnWidthAuto(Me.dgvUserPower, _
                                               {0, 0, 1.2, 0, 1.5, 0, 0, 2, 0, 0, 3.5, 2})
        ' Only the text columns Division, Subject, Option, Tool, Date and Status are left-aligned,
        ' and the next call makes this same set unsortable.
        mdlDataGridView.udgdColumnAlign(Me.dgvUserPower, DataGridViewContentAlignment.MiddleLeft, _
                                            {2, 4, 10, 11, 7, 12})
        mdlDataGridView.udgdColumnNotSortable(Me.dgvUserPower, _
                                                    {11, 2, 4, 7, 10, 12})
        With Me.dgvUserPower
            .RowHeadersVisible = False
            .AllowUserToResizeColumns = False
            .AllowUserToOrderColumns = False
            .AllowUserToResizeRows = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .MultiSelect = False
            .TabStop = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            ' Any earlier rows are cleared first, so repeated calls always end with exactly
            ' fifteen empty rows.
            .Rows.Clear()
            .Rows.Add(15)
            ' Each column named by a cx constant here is made read-only, so cell values change
            ' only through code.
            .Columns(cxDate).ReadOnly = True
            .Columns(cxFinalId).ReadOnly = True
            .Columns(cxSubjectTrialId).ReadOnly = True
            .Columns(cxDivision).ReadOnly = True
            .Columns(cxFinalOptid).ReadOnly = True
            .Columns(cxDivisionId).ReadOnly = True
            .Columns(cxSubjectName).ReadOnly = True
            .Columns(cxFinalToolid).ReadOnly = True
            .Columns(cxOptSubjectid).ReadOnly = True
            .Columns(cxOptSubjectName).ReadOnly = True
            .Columns(cxToolid).ReadOnly = True
            .Columns(cxToolName).ReadOnly = True
            .Columns(cxStatus).ReadOnly = True
        End With
    End Sub

End Class
