' Sets up the trial report card form: fills the course, division and term combos from conSchool,
' reads display and upload settings through getParams on conReg, and resets the student and
' assessment selections. The division and term lists depend on the course combo's selected value,
' and a value of -99999 produces an empty list through a "1=2" condition. The assessment picker
' runs frmSelectPanel1 filtered by course, term and part. loadAssessments turns a comma-separated
' list of trial ids into display text and names, then restores the saved rank, graph, photo and
' logo options.
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms
Imports System.Drawing.Printing

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the full form setup before getDtGraph.
    ''' </summary>
    Private Sub init()
        initForm()
        getDtGraph()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)
        refreshForm()
    End Sub

    ''' <summary>
    ''' Also callable on its own to reset the whole form back to its starting state.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        showRemarks = getParams("SHOW_REMARKS", conReg)
        showdate = getParams("SHOW_DATE_REPORTCARD", conReg)
        clearStdents()
        clearAssessments()
        assessmentCount = 0
        ' The track bar range is set before getFormValues. The label is built after that call, so
        ' it reflects the value then in place; for example, 75 gives "Reduced to 75% of normal
        ' size".
        trackBar.Minimum = 10
        trackBar.Maximum = 100
        getFormValues()
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
        abValue = getParams("USA_ABSENT_CHARACTER", conReg)
        noData = False
        lblStudCount.Visible = False
        pgBarAssessment.Visible = False
        lblStudPer.Visible = False
        lblConvertedVal.Text = getParams("UASASSESSMENTCONVERTIONMARK", conReg)
        cboCourse.Select()
        ' Upload is only possible when gISWebConnectivity is set.
        If gISWebConnectivity Then
            btnUpload.Enabled = True
        Else
            btnUpload.Enabled = False
        End If
        ' Only the exact text "True" shows the PDF button. Any other stored text hides it.
        If getParams("STUDENTWISE_PDFFILE_REPORTCARDS", conReg) = "True" Then
            btnPdf.Visible = True
        Else
            btnPdf.Visible = False
        End If
        headoftheInstitution = getParams("HEADOFTHEINSTITUTION", conReg)
        installationId = getParams("INSTALLATION-ID", conReg)
        strSchoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg)
        strBaseAddress = getParams("ESS_ONLINE_BASEADDRESS", conReg)
        strBucketName = getParams("ESS_ONLINE_S3PATH", conReg)
    End Sub

    ''' <summary>
    ''' fillCourse must come first because fillDivision and fillTerm both read
    ''' cboCourse.SelectedValue.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
    End Sub

    Private Sub fillCourse()
        ' The DataSource is detached before refilling so the combo is rebound from scratch.
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' For -99999 the table clause ends in "where 1=2", so the combo is bound to the same
        ' columns but receives no rows.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        End If
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        If cboCourse.SelectedValue <> -99999L Then
            ' DISTINCT with this join chain limits the list to terms that have at least one trial
            ' for a subject assessment under a part of the selected course.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc")
        Else
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc")
        End If

    End Sub

    Private Sub clearStdents()
        txtStudent.Text = ""
        strSelCont = ""
    End Sub


    Private Sub clearAssessments()
        txtAssessment.Text = ""
        strSelAssessment = ""
    End Sub

    Private Sub showAssessments()
        With frmSelectPanel1
            ' Lists distinct trial ids with their names, ordered by the trial order in
            ' USACourseSubjectTrial.
            .LoadSelectDet("DISTINCT USACourseSubjectTrial.TrialId", "TrialName", "USACourseSubjectTrial.TrialOrder", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId "
            .currOrderBy = "USACourseSubjectTrial.TrialOrder"
            .IsExtendedSearch = True
            .currLeft = Location.X + 140
            .currTop = Location.Y + 140
            .currConn = conSchool
            ' Both course and term must differ from -99999; otherwise the "1=2" condition leaves
            ' the picker empty.
            If cboCourse.SelectedValue <> -99999L And cboTerm.SelectedValue <> -99999L Then
                .currWhere = "USACoursePart.CourseId=" & cboCourse.SelectedValue & " And " & " " & _
                            "USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And PartId=" & gcnstPart1Id
            Else
                .currWhere = "1=2"
            End If
            .currFormHW(275, 300)
            .currCapName1 = "Assessment"
            .currColWidth(15, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 3
            ' Hands the current selection string to the panel before it is shown.
            .currCheck = strSelAssessment
            .currColNeeded = .currCapName1
            .ShowDialog()
        End With
    End Sub


    ''' <summary>
    ''' trialId is a comma-separated id list. For "3,7", Split gives two elements, the text becomes
    ''' "2 Assessment Selected", and the names are joined as "NameA,NameB".
    ''' </summary>
    Private Sub loadAssessments(ByVal trialId As String)
        Dim strSpTrial() As String
        Dim dtTrial As DataTable
        strSpTrial = Split(trialId, ",")
        strSelAssessmentNames = ""
        ' Split of an empty string still yields one element. The single-id branch therefore checks
        ' strSelAssessment and clears the text when nothing is selected.
        If strSpTrial.Length = 1 Then
            If strSelAssessment <> String.Empty Then
                strQry = "Select TrialName FROM USATrialMaster WHERE TrialId= " & trialId
                cmd = New OleDbCommand(strQry, conSchool)
                txtAssessment.Text = cmd.ExecuteScalar
                strSelAssessmentNames = txtAssessment.Text
            Else
                txtAssessment.Text = ""
            End If
        Else
            txtAssessment.Text = strSpTrial.Length & " Assessment Selected"
            strSelAssessmentNames = ""
            If strSelAssessment <> String.Empty Then
                strQry = "Select TrialName FROM USATrialMaster WHERE TrialId IN (" & trialId & ")"
                dtTrial = New DataTable
                dtTrial = getDataTable(strQry, conSchool)
                ' Names are appended in the order the rows come back; the query has no ORDER BY.
                If dtTrial.Rows.Count > 0 Then
                    For index = 0 To dtTrial.Rows.Count - 1
                        If strSelAssessmentNames = "" Then
                            strSelAssessmentNames = dtTrial.Rows(index)("TrialName")
                        Else
                            strSelAssessmentNames = strSelAssessmentNames + "," + dtTrial.Rows(index)("TrialName")
                        End If
                    Next index
                End If
            End If
        End If
        ' This counts Split elements, so an empty selection still sets the count to 1.
        assessmentCount = strSpTrial.Length

        ' The rank options are re-enabled and restored from the settings saved for this form.
        chkPercentileRank.Enabled = True
        chkPercentileRank.Checked = getFormSettings(Me.Name, "SHOW_PERCENTILE_RANK", conReg)

        chkShowRank.Enabled = True
        chkShowRank.Checked = getFormSettings(Me.Name, "SHOW_RANK", conReg)

        ' A RANK_TYPE of "C" selects course-wise ranking, and every other value falls back to
        ' division-wise.
        If getFormSettings(Me.Name, "RANK_TYPE", conReg) = "C" Then
            rdbCourseWiseRank.Checked = True
        Else
            rdbDivisionwiseRank.Checked = True
        End If
        ' The graph, student photo and school logo options are restored after the rank options.
        getGraphSavedAndDefaultValues()

        getStudentPhotoSavedAndDefaultValues()
        getSchoolLogoSavedAndDefaultValues()
    End Sub
End Class
