' Supplies a term report card form with maximum-mark lookups and the event handlers for its
' controls. Each max-mark function sends one SQL query that sums CourseSubjectAssessment
' weightages over the same join of final settings, course subjects, course parts, subjects and
' assessments. Every query is limited to the selected course and to rows marked for promotion and
' for the report card. The variants differ only in their term, assessment and subject filters. The
' overall variants take their term list from cboTerm.Tag, so that tag must hold the current term
' choice. The handlers keep the dependent combos, checkboxes and layout boxes in step with the
' course, term and option choices, and most pass any exception to errorTrap with the text "Item".
Imports eSSOnline.Common
Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sums the weightage of one internal-type ('I') assessment in one term. The result is one row
    ''' with column Expr1, which SQL leaves NULL when no rows match. The course id is read from
    ''' cboCourse.SelectedValue at call time, so a course must already be selected.
    ''' </summary>
    Private Function getInternalMaxScore(ByVal trmId As Integer, ByVal assId As Integer) As DataTable
        Return (getDataTable("SELECT     SUM(CSA.Weightage) AS Expr1
                 FROM   (((((         USACourseFinalSetting AS CFS INNER JOIN
                 USACourseSubjectAssessment AS CSA ON CFS.CourseSubjectAssessmentId = CSA.CourseSubjectAssessmentId ) INNER JOIN
                 USACourseSubject AS CS ON CSA.CourseSubjectId = CS.CourseSubjectId ) INNER JOIN
                 USACoursePart AS CP ON CS.CoursePartId = CP.CoursePartId ) INNER JOIN
                 USASubjectMaster AS S ON CS.SubjectId = S.SubjectId ) INNER JOIN
                 USAAssessmentMaster AS A ON CSA.AssessmentId = A.AssessmentId )
                 WHERE        (CP.CourseId =" & cboCourse.SelectedValue & ") AND (CFS.TermId = " & trmId & ") AND (A.AssessmentType = 'I') " & " AND A.AssessmentId = " & assId & " And ConsiderPromotion ='Y' AND ReportCardSubject='Y'  ", conSchool, Nothing))
    End Function

    ''' <summary>
    ''' Works like getInternalMaxScore but filters by assessment type instead of assessment id.
    ''' Because assType sits inside a quoted literal, each apostrophe is doubled, so O'X becomes
    ''' O''X and the literal stays closed.
    ''' </summary>
    Private Function getAssMaxMark(ByVal trmId As Integer, ByVal assType As String) As DataTable
        Return (getDataTable("SELECT     SUM(CSA.Weightage) AS Expr1
                 FROM    (((((        USACourseFinalSetting AS CFS INNER JOIN
                 USACourseSubjectAssessment AS CSA ON CFS.CourseSubjectAssessmentId = CSA.CourseSubjectAssessmentId ) INNER JOIN
                 USACourseSubject AS CS ON CSA.CourseSubjectId = CS.CourseSubjectId ) INNER JOIN
                 USACoursePart AS CP ON CS.CoursePartId = CP.CoursePartId ) INNER JOIN
                 USASubjectMaster AS S ON CS.SubjectId = S.SubjectId ) INNER JOIN
                 USAAssessmentMaster AS A ON CSA.AssessmentId = A.AssessmentId )
                 WHERE        (CP.CourseId =" & cboCourse.SelectedValue & ") AND (CFS.TermId = " & trmId & ") AND (A.AssessmentType = '" & Replace(assType, "'", "''") & "') " & "And ConsiderPromotion ='Y' AND ReportCardSubject='Y'  ", conSchool, Nothing))
    End Function

    ''' <summary>
    ''' Totals the weightage of every assessment type in one term of the selected course, with no
    ''' subject or assessment filter.
    ''' </summary>
    Private Function getAssTrmMax(ByVal trmId As Integer) As DataTable
        Return (getDataTable("SELECT     SUM(CSA.Weightage) AS Expr1
                 FROM      (((((      USACourseFinalSetting AS CFS INNER JOIN
                 USACourseSubjectAssessment AS CSA ON CFS.CourseSubjectAssessmentId = CSA.CourseSubjectAssessmentId ) INNER JOIN
                 USACourseSubject AS CS ON CSA.CourseSubjectId = CS.CourseSubjectId ) INNER JOIN
                 USACoursePart AS CP ON CS.CoursePartId = CP.CoursePartId ) INNER JOIN
                 USASubjectMaster AS S ON CS.SubjectId = S.SubjectId ) INNER JOIN
                 USAAssessmentMaster AS A ON CSA.AssessmentId = A.AssessmentId )
                 WHERE        (CP.CourseId =" & cboCourse.SelectedValue & ") AND (CFS.TermId = " & trmId & ") " & "AND ConsiderPromotion ='Y' AND ReportCardSubject='Y'  ", conSchool, Nothing))
    End Function
    ''' <summary>
    ''' Sums one assessment type for one subject across the terms in cboTerm.Tag. The tag is pasted
    ''' into an IN list, so it must be a non-empty, comma-separated list of term ids such as 1,2.
    ''' </summary>
    Private Function getOverallAssMaxSubjectWise(ByVal assType As String, ByVal subId As Integer) As DataTable
        Return (getDataTable("SELECT   SUM(CSA.Weightage) AS Expr1
FROM        (((((    USACourseFinalSetting AS CFS INNER JOIN
                         USACourseSubjectAssessment AS CSA ON CFS.CourseSubjectAssessmentId = CSA.CourseSubjectAssessmentId ) INNER JOIN
                         USACourseSubject AS CS ON CSA.CourseSubjectId = CS.CourseSubjectId ) INNER JOIN
                         USACoursePart AS CP ON CS.CoursePartId = CP.CoursePartId ) INNER JOIN
                         USASubjectMaster AS S ON CS.SubjectId = S.SubjectId ) INNER JOIN
                         USAAssessmentMaster AS A ON CSA.AssessmentId = A.AssessmentId )
WHERE        (CP.CourseId =" & cboCourse.SelectedValue & ") AND (CFS.TermId in(" & cboTerm.Tag & ")) AND (A.AssessmentType = '" & Replace(assType, "'", "''") & "') And ConsiderPromotion ='Y' AND ReportCardSubject='Y' AND S.SubjectId=" & subId & "", conSchool, Nothing))
    End Function

    ''' <summary>
    ''' Covers the same term span as getOverallAssMaxSubjectWise, but counts every assessment type,
    ''' which gives the subject's overall maximum.
    ''' </summary>
    Private Function getOverallMaxSubWise(ByVal subId As Integer) As DataTable
        Return (getDataTable("SELECT   SUM(CSA.Weightage) AS Expr1
FROM       (((((     USACourseFinalSetting AS CFS INNER JOIN
                         USACourseSubjectAssessment AS CSA ON CFS.CourseSubjectAssessmentId = CSA.CourseSubjectAssessmentId) INNER JOIN
                         USACourseSubject AS CS ON CSA.CourseSubjectId = CS.CourseSubjectId ) INNER JOIN
                         USACoursePart AS CP ON CS.CoursePartId = CP.CoursePartId ) INNER JOIN
                         USASubjectMaster AS S ON CS.SubjectId = S.SubjectId ) INNER JOIN
                         USAAssessmentMaster AS A ON CSA.AssessmentId = A.AssessmentId )
WHERE        (CP.CourseId =" & cboCourse.SelectedValue & ") AND (CFS.TermId in(" & cboTerm.Tag & "))  And ConsiderPromotion ='Y' AND ReportCardSubject='Y' AND S.SubjectId=" & subId & "", conSchool, Nothing))
    End Function

    ''' <summary>
    ''' Returns the grand maximum over all subjects, all assessment types and the terms in
    ''' cboTerm.Tag for the selected course.
    ''' </summary>
    Private Function getOverallMax() As DataTable
        Return (getDataTable("SELECT     SUM(CSA.Weightage) AS Expr1
FROM       (((((     USACourseFinalSetting AS CFS INNER JOIN
                         USACourseSubjectAssessment AS CSA ON CFS.CourseSubjectAssessmentId = CSA.CourseSubjectAssessmentId ) INNER JOIN
                         USACourseSubject AS CS ON CSA.CourseSubjectId = CS.CourseSubjectId ) INNER JOIN
                         USACoursePart AS CP ON CS.CoursePartId = CP.CoursePartId ) INNER JOIN
                         USASubjectMaster AS S ON CS.SubjectId = S.SubjectId ) INNER JOIN
                         USAAssessmentMaster AS A ON CSA.AssessmentId = A.AssessmentId )
WHERE        (CP.CourseId =" & cboCourse.SelectedValue & ") AND (CFS.TermId IN(" & cboTerm.Tag & ")) AND ConsiderPromotion ='Y' AND ReportCardSubject='Y'  ", conSchool, Nothing))
    End Function

    ''' <summary>
    ''' Returns the internal ('I') weightage of one subject in one term. The single term id sits in
    ''' an IN list, which matches exactly as an equality test would.
    ''' </summary>
    Private Function getIntTermwiseMax(ByVal trmId As Integer, ByVal subId As Integer) As DataTable
        Return (getDataTable("SELECT   SUM(CSA.Weightage) AS Expr1
FROM           ((((( USACourseFinalSetting AS CFS INNER JOIN
                         USACourseSubjectAssessment AS CSA ON CFS.CourseSubjectAssessmentId = CSA.CourseSubjectAssessmentId) INNER JOIN
                         USACourseSubject AS CS ON CSA.CourseSubjectId = CS.CourseSubjectId) INNER JOIN
                         USACoursePart AS CP ON CS.CoursePartId = CP.CoursePartId) INNER JOIN
                         USASubjectMaster AS S ON CS.SubjectId = S.SubjectId )INNER JOIN
                         USAAssessmentMaster AS A ON CSA.AssessmentId = A.AssessmentId)
WHERE        (CP.CourseId =" & cboCourse.SelectedValue & ") AND (CFS.TermId in(" & trmId & ")) " & " And ConsiderPromotion ='Y' AND ReportCardSubject='Y' AND A.AssessmentType='I' And S.SubjectId=" & subId & "", conSchool, Nothing))
    End Function

    ''' <summary>
    ''' Counts all assessment types of one subject in one term, as the per-term counterpart of
    ''' getOverallMaxSubWise. The parameter order is subject first, then term, which is the reverse
    ''' of getIntTermwiseMax.
    ''' </summary>
    Private Function getOverallMaxTermWise(ByVal subId As Integer, ByVal trmId As Integer) As DataTable
        Return (getDataTable("SELECT   SUM(CSA.Weightage) AS Expr1
FROM          (((((  USACourseFinalSetting AS CFS INNER JOIN
                         USACourseSubjectAssessment AS CSA ON CFS.CourseSubjectAssessmentId = CSA.CourseSubjectAssessmentId ) INNER JOIN
                         USACourseSubject AS CS ON CSA.CourseSubjectId = CS.CourseSubjectId ) INNER JOIN
                         USACoursePart AS CP ON CS.CoursePartId = CP.CoursePartId ) INNER JOIN
                         USASubjectMaster AS S ON CS.SubjectId = S.SubjectId ) INNER JOIN
                         USAAssessmentMaster AS A ON CSA.AssessmentId = A.AssessmentId )
WHERE        (CP.CourseId =" & cboCourse.SelectedValue & ") AND (CFS.TermId in(" & trmId & ")) " & " And ConsiderPromotion ='Y' AND ReportCardSubject='Y' AND S.SubjectId=" & subId & "", conSchool, Nothing))
    End Function
    ''' <summary>
    ''' Maps a length to a column width. Any length up to 6 gives 6, and lengths 7 to 10 return
    ''' themselves. A longer length, such as 12, falls through to 0.
    ''' </summary>
    Private Function getColWidth(ByVal length As Integer) As Integer
        If length <= 6 Then
            Return 6
        ElseIf length = 7 Then
            Return 7
        ElseIf length = 8 Then
            Return 8
        ElseIf length = 9 Then
            Return 9
        ElseIf length = 10 Then
            Return 10
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Does its work only when the local PDF output folder exists; otherwise it returns without
    ''' touching the upload folder or calling toWeb.
    ''' </summary>
    Private Sub toCreateZipFile()
        Dim sPath As String = ""
        Dim istFilePaths As String()
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TermReportCard\Pdf") Then
            sPath = "C:\SCPRN\TermReportCard\Pdf"
        End If
        If sPath <> "" Then
            ' Creates the upload folder if needed, so it is in place before toWeb is called.
            If Not FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportcard") Then
                FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportcard")
            End If
            ' Directory.GetFiles throws if the PDF folder is removed between the existence check
            ' and this call.
            istFilePaths = IO.Directory.GetFiles(sPath)
            toWeb("Term Report Card", "", "")
        End If

    End Sub

    ''' <summary>
    ''' The add panel is hidden before init runs and the two options are hidden after it. If init
    ''' throws, the options keep their designer visibility and the error goes to errorTrap.
    ''' </summary>
    Private Sub frmTermReportCard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            pnlAdd.Visible = False
            Call init()
            chkAvoidGrade.Visible = False
            chkShwSumry.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Reacts only when the user is on cboCourse itself and a value is chosen. Changes made
            ' in code while another control has focus, such as during binding, therefore do not
            ' re-run the whole refill chain.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboCourse" AndAlso cboCourse.SelectedValue <> Nothing Then
                ' Divisions, course confirmation, and the term lists for main, co-scholastic,
                ' remarks, graph and attendance are refilled in this order. Each of them reads the
                ' newly selected course.
                Call fillDivision()
                Call getConfirmCourse()
                Call fillTerm()
                Call fillco_Scholastic_Term()
                Call fillTermRemarks()
                Call fillTermGraph()
                Call fillAttendanceTerm()
                'custom
                Call contentDelete(Me.ActiveControl.Name, clscustomarray.Term)
                chkCustomSelectAll.Checked = False
                newTabulationUsedCourses()
                setPromotionSetting()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            ' Any change of division clears the chosen students, so students picked earlier are
            ' not carried into the new division.
            Call clearStdents()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            ' Uses the same guard as the course handler: it runs only for a user change on cboTerm
            ' itself with a value chosen.
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" AndAlso cboTerm.SelectedValue <> Nothing Then
                ' The select-all box is reset for ordinary terms. The two special values -9998 and
                ' -99999 leave it as it is.
                If cboTerm.SelectedValue <> -9998L AndAlso cboTerm.SelectedValue <> -99999L Then
                    chkCustomSelectAll.Checked = False
                End If
                ctrl = cboTerm
                ' The value -9998 opens the custom picker: stored choices are checked, the panel
                ' is shown and cmbString gets the term key. The course, division, student, print,
                ' export, upload and tools controls stay disabled until a different value runs the
                ' else branch, which enables them again.
                If cboTerm.SelectedValue = -9998L Then
                    listCheck(clscustomarray.Term, cboTerm)
                    showSelectCustom(cboTerm)
                    cmbString = clscustomarray.Term
                    uEnableControls(False, cboCourse, cboDivision, btnSelStudents, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
                    cboTerm.Focus()
                Else
                    ' Any other value empties the custom id array in place, because Array.Clear
                    ' keeps the array's length. The custom panel is then hidden.
                    If Not IsNothing(arrayId) Then
                        Array.Clear(arrayId, 0, arrayId.Length)
                    End If
                    pnlCustom.Visible = False
                    Call contentDelete(Me.ActiveControl.Name, clscustomarray.Term)
                    chkCustomSelectAll.Checked = False
                    uEnableControls(True, cboCourse, cboDivision, btnSelStudents, chkShowCo_Scholastic_Subjects, btnPrint, btnExport, btnUpload, chkShowTools)
                    cboTerm.Focus()
                End If
                Call getScholastic_TermId()
                If cboTerm.SelectedValue <> -9998L Then
                    ' A tag of length 0 or 1, such as a single term id 3, turns off and locks the
                    ' overall-total option. A list like 1,2 has length 3 and enables it. The check
                    ' is skipped for -9998, so opening the custom picker leaves the option as it
                    ' is.
                    If cboTerm.Tag.ToString().Length <= 1 Then
                        chkShowOverallTotal.Checked = False
                        chkShowOverallTotal.Enabled = False
                    Else
                        chkShowOverallTotal.Enabled = True
                    End If
                End If
                ' The co-scholastic, graph and remarks term lists are refilled only when their
                ' option is on, but the attendance terms are refilled on every change.
                If chkShowCo_Scholastic_Subjects.Checked Then
                    Call fillco_Scholastic_Term()
                End If
                If chkGraph.Checked Then
                    Call fillTermGraph()
                End If
                If chkRemarks.Checked Then
                    Call fillTermRemarks()
                End If
                Call fillAttendanceTerm()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' The four logo position and size boxes can be edited only while the logo option is checked.
    ''' </summary>
    Private Sub chkLogo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogo.CheckedChanged
        If chkLogo.Checked = True Then
            txtLogoHeight.Enabled = True
            txtLogoWidth.Enabled = True
            txtLogoLeft.Enabled = True
            txtLogoTop.Enabled = True
        Else
            txtLogoHeight.Enabled = False
            txtLogoWidth.Enabled = False
            txtLogoLeft.Enabled = False
            txtLogoTop.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same enable-only-while-checked rule to the four CBSE logo boxes.
    ''' </summary>
    Private Sub chkCBSELogo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCBSELogo.CheckedChanged
        Try
            If chkCBSELogo.Checked = True Then
                txtCbseLogoHeight.Enabled = True
                txtCbseLogoLeft.Enabled = True
                txtCbseLogoTop.Enabled = True
                txtCbseLogoWidth.Enabled = True
            Else
                txtCbseLogoHeight.Enabled = False
                txtCbseLogoLeft.Enabled = False
                txtCbseLogoTop.Enabled = False
                txtCbseLogoWidth.Enabled = False
            End If
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub chkStudentPhoto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStudentPhoto.CheckedChanged
    End Sub

    Private Sub chkGraph_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGraph.CheckedChanged
        ' Refills the graph term list on every toggle, on or off, before the layout boxes are set.
        Call fillTermGraph()
        If chkGraph.Checked = True Then
            txtGraphLeft.Enabled = True
            txtGraphHeight.Enabled = True
            txtGraphWidth.Enabled = True
            txtGraphHeightPholder.Enabled = True
            cboTermGraph.Enabled = True
            ' Layout values come from two separate saved groups: CASE1 when the tools option is
            ' checked, and CASE2 otherwise. Each group has its own defaults for blank settings, so
            ' a blank CASE1 height becomes 9.3 while a blank CASE2 height becomes 16.2.
            If chkShowTools.Checked = True Then
                txtGraphLeft.Text = getFormSettings(Me.Name, "CASE1_GRAPH_LEFT", conReg, Nothing)
                txtGraphHeight.Text = getFormSettings(Me.Name, "CASE1_GRAPH_HEIGHT", conReg, Nothing)
                txtGraphWidth.Text = getFormSettings(Me.Name, "CASE1_GRAPH_WIDTH", conReg, Nothing)
                txtGraphHeightPholder.Text = getFormSettings(Me.Name, "CASE1_GRAPH_PLACEHOLDER_HEIGHT", conReg, Nothing)
                ' A numeric default is written into Text through implicit conversion, and only
                ' when the saved setting is blank or whitespace.
                If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                    txtGraphLeft.Text = 8
                End If
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                    txtGraphWidth.Text = 8
                End If
                If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                    txtGraphHeight.Text = 9.3
                End If
                If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                    txtGraphHeightPholder.Text = 5
                End If
            Else
                txtGraphLeft.Text = getFormSettings(Me.Name, "CASE2_GRAPH_LEFT", conReg, Nothing)
                txtGraphHeight.Text = getFormSettings(Me.Name, "CASE2_GRAPH_HEIGHT", conReg, Nothing)
                txtGraphWidth.Text = getFormSettings(Me.Name, "CASE2_GRAPH_WIDTH", conReg, Nothing)
                txtGraphHeightPholder.Text = getFormSettings(Me.Name, "CASE2_GRAPH_PLACEHOLDER_HEIGHT", conReg, Nothing)
                If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                    txtGraphLeft.Text = 0.5
                End If
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                    txtGraphWidth.Text = 5
                End If
                If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                    txtGraphHeight.Text = 16.2
                End If
                If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                    txtGraphHeightPholder.Text = 5
                End If

            End If
            rdbPattern.Enabled = True
            rdbColor.Enabled = True
        Else
            ' Turning the graph off disables the layout boxes and the pattern and colour choices
            ' but keeps the current text in the boxes.
            txtGraphLeft.Enabled = False
            txtGraphHeight.Enabled = False
            txtGraphWidth.Enabled = False
            txtGraphHeightPholder.Enabled = False
            rdbPattern.Enabled = False
            rdbColor.Enabled = False
            cboTermGraph.Enabled = False
        End If
    End Sub

    Private Sub btnSelStudents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelStudents.Click
        Try
            ' Shows the wait cursor while the selection panel is prepared. The catch also restores
            ' the default cursor, so an error does not leave the wait cursor showing.
            Me.Cursor = Cursors.WaitCursor
            frmSelectPanel1.BringToFront()
            frmSelectPanel1.pnlSms.Visible = True
            Call showStudents()
            ' strSelCont holds the last selection string. Students are reloaded only when
            ' gSelectStringId differs from it, so reopening with the same selection skips the
            ' reload.
            If Not strSelCont = gSelectStringId Then
                strSelCont = gSelectStringId
                Call loadStudents(strSelCont)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkShowCo_Scholastic_Subjects_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowCo_Scholastic_Subjects.CheckedChanged
        ' Refills the co-scholastic term list on every toggle before the dependent controls are
        ' set.
        Call fillco_Scholastic_Term()
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            ' Restoring SHOW_TOOLS from saved settings may change chkShowTools.Checked. When it
            ' does, chkShowTools raises CheckedChanged, and that handler reloads the saved graph
            ' data.
            chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", conReg, Nothing)
            chkShowTools.Enabled = True
            cbocoScholasticTerm.Enabled = True
            chkCoSchoRemarks.Enabled = True
        Else
            chkShowTools.Checked = False
            chkShowTools.Enabled = False
            cbocoScholasticTerm.Enabled = False
            ' Unchecking puts the co-scholastic term combo at -9999 and clears and locks the
            ' remarks option, along with the tools option above.
            cbocoScholasticTerm.SelectedValue = -9999
            chkCoSchoRemarks.Checked = False
            chkCoSchoRemarks.Enabled = False
        End If
    End Sub

    Private Sub txtStudent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStudent.KeyDown
        ' Pressing Delete in the student box clears the chosen students through clearStdents.
        If e.KeyValue = Keys.Delete Then
            Call clearStdents()
        End If
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' 'P' selects printing in ExportOrPrint. Once it returns, the percentage label,
            ' student count and progress bar are hidden, and the percentage text is left at 100%.
            Call ExportOrPrint("P")
            lblProgressPercentage.Visible = False
            lblStudCount.Visible = False
            pgbTermRC.Visible = False
            lblProgressPercentage.Text = "100%"
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub chkShowTools_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTools.CheckedChanged
        ' Every change to the tools option reloads the saved graph settings, including changes
        ' made in code by the co-scholastic handler.
        Call getGraphSavedData()
    End Sub

End Class
