' Sets up the final report card form: initForm reads the customer id, applies the title icon, runs
' refreshForm, then builds a fresh graph table. refreshForm fills the course, division and term
' lists and the print data, reads display and upload settings through getParams, and resets the
' student selection, progress bar, zoom slider and running term percentages. Divisions are
' filtered by the selected course, so courses must be filled first.
Imports Amazon
Imports Amazon.S3.Model
Imports Microsoft.Reporting.WinForms
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices.WindowsRuntime
Imports RALLEREL.frmSubAssessView

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    Private Sub init()
        initForm()
    End Sub

    Private Sub initForm()
        customerId = getParams("CUSTOMERID", conReg, Nothing)
        showTitleIcon(Me)
        refreshForm()
        getDtGraphTerm1()
        getDtGraphTerm2()
    End Sub

    Private Sub refreshForm()
        initCombo()
        filldtPrint()
        fillPrint()
        showDate = getParams("SHOW_DATE_REPORTCARD", conReg, Nothing)
        schoolMinPer = getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing)
        ' Only the exact text "True" turns this flag on; an empty or any other value leaves it
        ' False.
        showSingleTermFor9And10 = IIf(getParams("SHOW_SINGLE_TERM_9_AND_10", conReg, Nothing) = "True", True, False)
        clearStdents()
        pgbTermRC.Minimum = 0
        pgbTermRC.Maximum = 100
        ' The slider range is fixed before getFormValues runs, so the label below shows whatever
        ' value that call leaves.
        trackBar.Minimum = 10
        trackBar.Maximum = 100
        getFormValues()
        abValue = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        cboCourse.Select()
        lblProgressPercentage.Visible = False
        lblStudCount.Visible = False
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
        btnUpload.Enabled = gISWebConnectivity
        pgbTermRC.Visible = False
        lblProgressPercentage.Text = ""
        showRemarks = getParams("SHOW_REMARKS", conReg, Nothing)
        ' Running percentages are zeroed on each refresh so totals from an earlier run are not
        ' carried over.
        grandTermPer = 0.0
        grandTerm1Per = 0.0
        grandTerm2Per = 0.0
        installationId = getParams("INSTALLATION-ID", conReg, Nothing)
        strSchoolId = getParams("ESS_ONLINE_SCHOOL_ID", conReg, Nothing)
        strBaseAddress = getParams("ESS_ONLINE_BASEADDRESS", conReg, Nothing)
        strBucketName = getParams("ESS_ONLINE_S3PATH", conReg, Nothing)
    End Sub

    Private Sub clearStdents()
        txtStudent.Text = ""
        strSelStudCont = ""
    End Sub

    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        cboTerm.Enabled = False
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' When the course value is -99999 the list is filled from a condition that matches no row,
        ' leaving the division combo empty.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
    End Sub

    Private Sub getDtGraphTerm1()
        Dim dt As DataTable : dt = New DataTable
        dt.Columns.Add("SubjectName")
        dt.Columns.Add("MarkInPer")
        dt.Columns.Add("MaxPer")
        dt.Columns.Add("AvgPer")
        ' The columns are added without a type, so each holds strings; any earlier table is
        ' replaced rather than cleared.
        dtGraphTerm1 = dt
    End Sub

End Class
