' Handles the events of the student performance graph form that pick the student and chart
' options. Each radio button bolds its own label when checked and sets it back to regular when
' unchecked. The assessment and line options also redraw the report through viewGraph, but only
' while rvStudPerGraph is already showing. Changing the student hides the report and refills the
' subject, assessment and trial lists, depending on the term and course values. Most handlers send
' any exception message to errorTrap.
Partial Public Class frmStudentPerformanceGraph
    Inherits System.Windows.Forms.Form

#Region " Controls Events "
    'Assessment
    Private Sub rbnAssessment_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnAssessment.CheckedChanged
        Try
            If rbnAssessment.Checked = True Then
                rbnAssessment.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Else
                rbnAssessment.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            ' Redrawing only while the report is visible means toggling this option before a graph
            ' has been viewed just restyles the label.
            If rvStudPerGraph.Visible = True Then viewGraph()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other two options, this handler only restyles its label and never calls
    ''' viewGraph.
    ''' </summary>
    Private Sub rbnBar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnBar.CheckedChanged
        Try
            If rbnBar.Checked = True Then
                rbnBar.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Else
                rbnBar.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbnLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbnLine.CheckedChanged
        Try
            If rbnLine.Checked = True Then
                rbnLine.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Else
                rbnLine.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            If rvStudPerGraph.Visible = True Then viewGraph()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    'Student
    Private Sub cboStudent_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStudent.SelectedIndexChanged
        ' The lists are refilled only when the change comes from the user while cboStudent has
        ' focus. Code that sets SelectedValue, as btnSelStudents_Click does, skips this block.
        If IsNothing(Me.ActiveControl) = False AndAlso Me.ActiveControl.Name = "cboStudent" Then
            If cboTerm.SelectedValue <> -99999 Then
                rvStudPerGraph.Visible = False
                fillSubject()
                If cboCourse.SelectedValue = -9999 And cboStudent.SelectedValue <> -99999 Then
                    fillAssessment()
                    fillTrial()
                End If
            End If
        End If
        ' Any student change, from either source, leaves the report hidden, so a graph is never
        ' shown for a previous student.
        cboStudent.Focus()
        rvStudPerGraph.Visible = False
    End Sub

    Private Sub btnSelStudents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelStudents.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            SelectStudent()
            ' A return of -1 applies nothing from the selection, but isValidView below still runs.
            If gSelectReturnId <> -1 Then
                cboStudent.SelectedValue = CInt(gSelectReturnId)
                If cboCourse.SelectedValue = -9999 Then
                    If cboTerm.SelectedValue = -99999 Then
                        cboTerm.Select()
                        ' With no term chosen, focus moves to cboTerm and no lists are filled.
                        uMsgE("Select Term")
                    Else
                        fillSubject()
                        fillAssessment()
                        fillTrial()
                    End If
                End If
                cboStudent.Focus()
            End If
            isValidView()
            ' When a term is set, fillSubject runs a second time here, after isValidView.
            If gSelectReturnId <> -1 Then fillSubject()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' The cursor is restored before the error is reported so the wait cursor does not stay
            ' on.
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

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

    Private Sub cboStudents_TabStopChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStudents.TabStopChanged

    End Sub
#End Region

End Class
