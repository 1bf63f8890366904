Imports Microsoft.Reporting.WinForms
Imports System.Text.RegularExpressions
Partial Public Class frmMarkEntryMissingRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the Load event of the frmMarkEntryMissingRpt control.
    ''' Form Load Events and Methods
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub frmMarkEntryMissingRpt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.WaitCursor
            init()
            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
        ' Runs even when the Try block above ended in the catch.
        ReportViewer1.RefreshReport()
    End Sub

    ''' <summary>
    ''' Last table loaded by getSubjectDetails.
    ''' </summary>
    Private dt As DataTable
    ''' <summary>
    ''' 1 when the report is per student and 0 otherwise. It is set on each View click.
    ''' </summary>
    Private studWise As Integer
    Private reportPath As String
    ''' <summary>
    ''' Counts runs of non-whitespace, e.g. "Unit Test  1" gives 3 and an empty string gives 0. A
    ''' Nothing value throws ArgumentNullException.
    ''' </summary>
    Public Function CountWords(value As String) As Integer
        Return Regex.Matches(value, "\S+").Count
    End Function

    ''' <summary>
    ''' Gets the subject details.
    ''' </summary>
    ''' <returns></returns>
    Private Function getSubjectDetails() As DataTable
        Dim subjectId As String = String.Empty
        Dim Query As String
        For i As Integer = 0 To cboSubject.Items.Count - 1
            ' Every listed subject is collected, not just the selected one. Entries whose first
            ' column is -99999 or not numeric are left out. The selected subject is applied later
            ' as a DataTable filter on the result.
            If cboSubject.Items(i)(0) <> -99999 AndAlso IsNumeric(cboSubject.Items(i)(0)) Then subjectId = subjectId & cboSubject.Items(i)(0) & ","
        Next
        ' Drops the comma left after the last id, e.g. "12,15," becomes "12,15" for the IN list.
        subjectId = subjectId.TrimEnd(",")
        ' One row per assessment and trial of each subject, so term and trial combinations can be
        ' checked in memory without further queries.
        Query = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, TermId, TrialId, MaxMark, CourseSubjectTrialId FROM  USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId  WHERE CourseSubjectId In(" + subjectId + ")"
        ' The table is kept in the dt field as well as returned, and each call replaces it.
        dt = getDataTable(Query, conSchool, Nothing)
        Return dt
    End Function
    ''' <summary>
    ''' Existing AssesID by SubjectID.
    ''' </summary>
    Private Sub existAssessmentId()
        ' Runs after a subject change with subject, assessment, term and trial all chosen. It
        ' keeps each chosen value that still has a row for the subject. It refills only from the
        ' first list that no longer matches: a missing assessment refills assessment, term and
        ' trial; a missing term refills term and trial; a missing trial refills the trial list
        ' alone.
        Dim dtSub As New DataTable
        ' With one item or fewer in the subject list nothing is checked and the lists stay as they
        ' are.
        If cboSubject.Items.Count > 1 Then
            dtSub = getSubjectDetails()
            If dtSub.Rows.Count > 0 Then
                ' Selected values are spliced straight into the filter text, so callers reach this
                ' only with all of them set.
                Dim drArr As DataRow() = dtSub.Select("AssessmentId=" & cboAssessment.SelectedValue)
                If drArr.Count > 0 Then
                    Dim drSubArr As DataRow()
                    ' -9999 leaves the subject out of the filter, so a match for any listed
                    ' subject is enough.
                    If cboSubject.SelectedValue = -9999 Then
                        drSubArr = dtSub.Select(" AssessmentId=" & drArr(0)("AssessmentId"))
                    ElseIf cboSubject.SelectedValue <> -9999 Then
                        drSubArr = dtSub.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND AssessmentId=" & drArr(0)("AssessmentId"))
                    End If
                    If drSubArr.Count > 0 Then
                        fillAssessment()
                        ' Set after the refill so the kept assessment is the one selected in the
                        ' reloaded list.
                        cboAssessment.SelectedValue = drSubArr(0)("AssessmentId")

                        Dim drArrAssessId As DataRow()
                        If cboSubject.SelectedValue = -9999 Then
                            drArrAssessId = dtSub.Select("  AssessmentId=" & drSubArr(0)("AssessmentId") & " AND TermId=" & cboTerm.SelectedValue)
                        ElseIf cboSubject.SelectedValue <> -9999 Then
                            drArrAssessId = dtSub.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND AssessmentId=" & drSubArr(0)("AssessmentId") & " AND TermId=" & cboTerm.SelectedValue)
                        End If
                        If drArrAssessId.Count > 0 Then
                            Dim drTrial As DataRow()
                            If cboSubject.SelectedValue = -9999 Then
                                drTrial = dtSub.Select(" AssessmentId=" & drSubArr(0)("AssessmentId") & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue)
                            ElseIf cboSubject.SelectedValue <> -9999 Then
                                drTrial = dtSub.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND AssessmentId=" & drSubArr(0)("AssessmentId") & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue)
                            End If
                            ' Assessment and term still fit here, so only the trial list is
                            ' reloaded.
                            If drTrial.Count <= 0 Then
                                fillTrial()
                            End If
                        Else
                            ' The term no longer fits, and trial rows are keyed by term, so both
                            ' lists are reloaded.
                            fillTerm()
                            fillTrial()
                        End If
                    Else
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                    End If
                Else
                    ' No row has the chosen assessment at all, so assessment, term and trial are
                    ' all reloaded.
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Existing Terms based ID by SubjectID
    ''' </summary>
    Private Sub existTerm()

        ' Runs after an assessment change. The term is kept if some row matches subject,
        ' assessment and term, and the trial is then kept only if it matches as well. Otherwise
        ' the term and trial lists, or the trial list alone, are refilled.
        Dim dtSub As New DataTable
        If cboSubject.Items.Count > 1 Then
            dtSub = getSubjectDetails()
            If dtSub.Rows.Count > 0 Then
                Dim drSubTermArr As DataRow()
                If cboSubject.SelectedValue = -9999 Then
                    drSubTermArr = dtSub.Select(" AssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue)
                ElseIf cboSubject.SelectedValue <> -9999 Then
                    drSubTermArr = dtSub.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND AssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue)
                End If
                If drSubTermArr.Count > 0 Then
                    Dim drTrial As DataRow()
                    If cboSubject.SelectedValue = -9999 Then
                        drTrial = dtSub.Select(" AssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue)
                    ElseIf cboSubject.SelectedValue <> -9999 Then
                        drTrial = dtSub.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND AssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue)
                    End If
                    If drTrial.Count <= 0 Then
                        fillTrial()
                    End If
                Else
                    fillTerm()
                    fillTrial()
                End If
            Else
                fillTerm()
                fillTrial()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Existing Trails Based ID by SubjectID
    ''' </summary>
    Private Sub existTrial()

        ' Runs after a term change. Only the trial list is refilled, and only when the chosen
        ' trial has no row for the current subject, assessment and term.
        Dim dtSub As New DataTable
        If cboSubject.Items.Count > 1 Then
            dtSub = getSubjectDetails()
            If dtSub.Rows.Count > 0 Then
                Dim drTrial As DataRow()
                If cboSubject.SelectedValue = -9999 Then
                    drTrial = dtSub.Select(" AssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue)
                ElseIf cboSubject.SelectedValue <> -9999 Then
                    drTrial = dtSub.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND AssessmentId=" & cboAssessment.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & cboTrial.SelectedValue)
                End If
                If drTrial.Count <= 0 Then
                    fillTrial()
                End If
            Else
                fillTrial()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the Event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Each handler acts only when its own combo is the active control. Because of this,
            ' the SelectedIndexChanged events raised while other lists are refilled do not start
            ' further cascades.
            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboCourse") And (cboCourse.SelectedValue <> Nothing) Then
                    fillDivision()
                    fillPart()
                    fillSubject()
                    fillTerm()
                    fillTrial()
                    fillAssessment()
                    fillUser()
                    ' Any filter change hides the viewer so it never shows a report for an earlier
                    ' selection.
                    ReportViewer1.Visible = False
                    ' Focus is put back on the combo after the refills so the next change still
                    ' passes the ActiveControl check.
                    cboCourse.Focus()

                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the Event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboDivision") And (cboDivision.SelectedValue <> Nothing) Then
                    cboDivision.Focus()
                    fillUser()
                    ReportViewer1.Visible = False
                End If
                ' The viewer is hidden on every division change, whether or not the branch above
                ' ran.
                ReportViewer1.Visible = False
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the Event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cboPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPart.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboPart") And (cboPart.SelectedValue <> Nothing) Then
                    fillSubject()
                    fillTerm()
                    fillTrial()
                    fillAssessment()
                    fillUser()
                    cboPart.Focus()
                    ReportViewer1.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the Event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cboSubject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then

                ' With assessment, term and trial all chosen, the current choices are checked and
                ' kept where they still fit the subject.
                If (Me.ActiveControl.Name = "cboSubject") And (cboSubject.SelectedValue <> Nothing) And (cboAssessment.SelectedValue <> Nothing) And (cboTerm.SelectedValue <> Nothing) And (cboTrial.SelectedValue <> Nothing) Then
                    ReportViewer1.Visible = False
                    existAssessmentId()
                    cboSubject.Focus()

                ElseIf (Me.ActiveControl.Name = "cboSubject") And (cboSubject.SelectedValue <> Nothing) And (cboAssessment.SelectedValue = Nothing) And (cboTerm.SelectedValue = Nothing) And (cboTrial.SelectedValue = Nothing) Then
                    ReportViewer1.Visible = False
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    fillUser()
                    cboSubject.Focus()

                End If
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the Event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cboAssessment_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboAssessment.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboAssessment") And (cboAssessment.SelectedValue <> Nothing) Then
                    existTerm()
                    fillUser()
                    ReportViewer1.Visible = False
                    cboAssessment.Focus()
                End If

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the Event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try

            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboTerm") And (cboTerm.SelectedValue <> Nothing) Then
                    ' A term change can only make the trial invalid, so the assessment and term
                    ' lists are left alone.
                    existTrial()
                    fillUser()
                    ReportViewer1.Visible = False
                    cboTerm.Focus()
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the Event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cboTrial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTrial.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor

            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboTrial") AndAlso (cboTrial.SelectedValue <> Nothing) Then

                    ReportViewer1.Visible = False
                    cboTrial.Focus()
                    fillUser()
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the Event.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cboUser_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUser.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor

            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboUser") AndAlso (cboUser.SelectedValue <> Nothing) Then

                    ReportViewer1.Visible = False
                    cboUser.Focus()
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the CheckedChanged event of the chkbxStudWise control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub chkbxStudWise_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbxStudWise.CheckedChanged
        Try
            ReportViewer1.Visible = False
            chkbxStudWise.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Handles the Click event of the btnView control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click

        Try
            ' Hidden before validation so a failed check leaves no earlier report on screen.
            ReportViewer1.Visible = False
            Me.Cursor = Cursors.WaitCursor
            If isValidView() Then
                ' The checkbox is read only here, when View is clicked. Toggling it afterwards
                ' just hides the report until View is clicked again.
                If chkbxStudWise.Checked Then
                    studWise = 1
                    getStudWiseDetails()
                    viewReport()
                Else
                    studWise = 0
                    getDetails()
                    viewReport()
                End If

            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try

    End Sub


    ''' <summary>
    ''' Handles the Click event of the btnRefresh control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Handles the Click event of the btnClose control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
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
    ''' Handles the KeyDown event of the cboCourse control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
    Private Sub cboCourse_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        Try
            ' Enter moves focus down the filter order: course, division, part, subject,
            ' assessment, term, trial.
            If e.KeyValue = 13 Then 'Enter Key
                cboDivision.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Handles the KeyDown event of the cboDivision control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
    Private Sub cboDivision_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        Try
            If e.KeyValue = 13 Then 'Enter Key
                cboPart.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the KeyDown event of the cboPart control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
    Private Sub cboPart_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboPart.KeyDown
        Try
            If e.KeyValue = 13 Then 'Enter Key
                cboSubject.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the KeyDown event of the cboSubject control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
    Private Sub cboSubject_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        Try
            If e.KeyValue = 13 Then 'Enter Key
                cboAssessment.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub


    ''' <summary>
    ''' Handles the KeyDown event of the cboAssessment control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
    Private Sub cboAssessment_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboAssessment.KeyDown
        Try
            If e.KeyValue = 13 Then 'Enter Key
                cboTerm.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the KeyDown event of the cboTerm control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    '''<param name="e">The <see cref="System.Windows.Forms.KeyEventArgs"/> instance containing the event data.</param>
    Private Sub cboTerm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        Try
            If e.KeyValue = 13 Then 'Enter Key
                cboTrial.Focus()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
