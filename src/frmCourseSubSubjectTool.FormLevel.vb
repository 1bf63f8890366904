' Sets up the form and keeps its cascading selections for sub-subject assessment trials in step
' with stored data. init runs initForm, which sets the shared inactive-row colour, shows the title
' icon and calls refreshForm. refreshForm refills the combos and the grid, resets the max-mark
' fields, sets Save and Delete from permissions and reads the online school id setting.
' existSubSubject calls getSubjectDetails to find out how much of the current selection already
' has stored rows, then refills only the combos below the first level that has none.
Partial Public Class frmCourseSubSubjectTool
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#End Region

#Region "Form Level Functions"

    Private Sub init()
        initForm()
    End Sub

    Private Sub initForm()
        gInactiveRowColor = Color.FromArgb(235, 235, 235)
        showTitleIcon(Me)
        refreshForm()
    End Sub

    Private Sub refreshForm()
        fillCombo()
        filldgvTool()
        dgvTool.Visible = False
        cboSection.Select()
        lblMaxMark.Visible = True
        txtMaxMark.Visible = True
        txtMaxMark.Text = ""
        ' The max mark is shown but cannot be typed into after a refresh.
        txtMaxMark.ReadOnly = True
        txtToolMaxMark.Text = ""
        cboSection.Select()
        initGrid()
        blView = False
        chkbxshowinReportCard.Checked = False
        ' Each button is enabled only when isActionAvailable grants that action for this form's
        ' caption.
        btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        strEssOnlineSchoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg, Nothing)
    End Sub

    Private Function getSubjectDetails() As DataTable
        Dim strQuery As String
        Dim strSubjectId As String = String.Empty
        ' Builds a comma-separated id list from every subject item except the -99999 entry, so ids
        ' 5, -99999 and 8 give "5,8".
        For i = 0 To cboSubject.Items.Count - 1
            If cboSubject.Items(i)(0) <> -99999 Then
                strSubjectId = strSubjectId & cboSubject.Items(i)(0) & ","
            End If
        Next
        ' Drops the trailing comma so the list fits inside the SQL IN clause.
        strSubjectId = strSubjectId.TrimEnd(",")
        ' The inner joins return one row per sub-subject trial, with its assessment, term, trial
        ' and max mark, for the listed subjects.
        strQuery = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectAssessment.CourseSubjectId, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.MaxMark, USACourseSubjectTrial.CourseSubjectTrialId,USACourseSubSubjectTrial.SubjectId" &
            vbCrLf & "FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId" &
            vbCrLf & "WHERE (((USACourseSubjectAssessment.CourseSubjectId) In(" & strSubjectId & ")))"
        dt = getDataTable(strQuery, conSchool, Nothing)
        Return dt
    End Function

    Private Sub existSubSubject()
        Dim dt As New DataTable
        ' Does nothing unless the subject combo holds more than one item.
        If cboSubject.Items.Count > 1 Then
            dt = getSubjectDetails()
            If dt.Rows.Count > 0 Then
                Dim drFilter() As DataRow
                ' Any stored row for the chosen sub-subject supplies the AssessmentId used in the
                ' next filter.
                drFilter = dt.Select("SubjectId=" & cboSubSubject.SelectedValue)
                If drFilter.Count > 0 Then
                    Dim drFilterAssSub() As DataRow
                    ' Keeps the rows for the current subject, that assessment and the chosen
                    ' sub-subject.
                    drFilterAssSub = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And AssessmentId=" & drFilter(0)!AssessmentId & " And SubjectId=" & cboSubSubject.SelectedValue)
                    If drFilterAssSub.Count > 0 Then
                        ' The selection is applied again after the sub-subject combo is refilled.
                        fillSubSubject()
                        cboSubSubject.SelectedValue = drFilterAssSub(0)!SubjectId
                        If cboSubSubject.SelectedValue <> -9999 Then
                            ' Checks whether the chosen term already has a stored row for this
                            ' assessment and sub-subject.
                            Dim drTerm() As DataRow = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & drFilterAssSub(0)!CourseSubjectAssessmentId & " And TermId=" & cboTerm.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue)
                            If drTerm.Count > 0 Then
                                Dim drTrial As DataRow() = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & drFilterAssSub(0)!CourseSubjectAssessmentId & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue)
                                ' Only when the term, the trial and the sub-subject all match is
                                ' the stored max mark loaded.
                                If drTrial.Count > 0 Then
                                    getMaxMarkSubSubjectTrial()
                                Else
                                    fillTrial()
                                    uTxtClear(txtMaxMark)
                                End If
                            Else
                                ' The term has no stored row, so the term and trial lists are
                                ' rebuilt and the max mark is cleared.
                                fillTerm()
                                fillTrial()
                                uTxtClear(txtMaxMark)
                            End If
                            Exit Sub
                        End If
                    Else
                        ' The sub-subject is not stored under this subject, so every dependent
                        ' list is rebuilt.
                        fillSubSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    ' The chosen sub-subject has no stored rows at all, so the same full reset
                    ' applies.
                    fillSubSubject()
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            End If
        End If
    End Sub

#End Region

End Class
