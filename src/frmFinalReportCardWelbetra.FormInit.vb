' Prepares a report-card form for use. init runs initForm, which sets the title icon, resets
' everything through refreshForm, then creates two empty tables for per-subject graph data for
' term 1 and term 2. refreshForm fills the course, division and term combos and the print data,
' reads settings through getParams on conReg, clears the student selection and resets the progress
' bar, track bar, upload button and grand percentages.
Imports Microsoft.Reporting.WinForms

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#End Region

#Region "Form Events"
    Private Sub init()
        initForm()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)

        refreshForm()

        ' The graph tables are built only here, not in refreshForm, so a refresh keeps the
        ' existing tables.
        getDtGraphTerm1()
        getDtGraphTerm2()
    End Sub
    Private Sub refreshForm()
        initCombo()
        filldtPrint()
        fillPrint()

        showDate = getParams("SHOW_DATE_REPORTCARD", conReg, Nothing)
        showRemarks = getParams("SHOW_REMARKS", conReg, Nothing)

        schoolMinPer = CInt(mdlDatabase.getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing))

        ' Only the exact string "True" turns this on; any other value, such as "true", gives
        ' False.
        showSingleTermFor9And10 = IIf(mdlDatabase.getParams("SHOW_SINGLE_TERM_9_AND_10", conReg, Nothing) = "True", True, False)

        clearStdents()

        pgbTermRC.Minimum = 0
        pgbTermRC.Maximum = 100

        ' The range is set before the label below is built from trackBar.Value, giving text such
        ' as "Reduced to 60% of normal size".
        trackBar.Minimum = 10
        trackBar.Maximum = 100
        getFormValues()
        abValue = mdlDatabase.getParams("USA_ABSENT_CHARACTER", conReg, Nothing)
        cboCourse.Select()
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"

        If (gISWebConnectivity = False) Then
            btnUpload.Enabled = False
        Else
            btnUpload.Enabled = True
        End If

        pgbTermRC.Visible = False
        lblProgressPercentage.Text = ""

        grandTermPer = Nothing
        grandTerm1Per = Nothing
        grandTerm2Per = Nothing

    End Sub
    Private Sub clearStdents()
        txtStudent.Text = ""
        strSelStudCont = ""
    End Sub
#End Region

#Region "Form Functions"
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        ' The term combo starts disabled after every refill.
        cboTerm.Enabled = False
    End Sub
    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillDivision()
        cboDivision.DataSource = Nothing

        ' For the value -99999 the filter 1=2 matches no rows, so the division combo is bound but
        ' empty.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        End If
        ' Divisions are limited to the selected course and ordered by SlOrder.
        ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

    End Sub
    Private Sub getDtGraphTerm1()
        'CREATE DATATABLE
        dtGraphTerm1 = New DataTable
        ' The columns have no type, so they hold values as objects.
        dtGraphTerm1.Columns.Add("SubjectName")
        dtGraphTerm1.Columns.Add("MarkInPer")
        dtGraphTerm1.Columns.Add("MaxPer")
        dtGraphTerm1.Columns.Add("AvgPer")
    End Sub

    Private Sub getDtGraphTerm2()
        'CREATE DATATABLE
        dtGraphTerm2 = New DataTable
        dtGraphTerm2.Columns.Add("SubjectName")
        dtGraphTerm2.Columns.Add("MarkInPer")
        dtGraphTerm2.Columns.Add("MaxPer")
        dtGraphTerm2.Columns.Add("AvgPer")
    End Sub
#End Region

End Class
