' Prepares the term and promotion report form before use. init sets the form icon and resets every
' control and the grid, then builds the empty SMS table dtSMS and the placeholder table in ds.
' refreshForm clears the report filter strings, resets the check boxes and option buttons,
' rebuilds the grid and re-enables the selection controls. The grid must be built by initGrid
' before refreshGrid runs, because refreshGrid indexes the columns that initGrid creates.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class frmTermPromotionRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' dtSMSColAdd clears only rows, so init is expected to run once per form; calling it again
    ''' would add column names that already exist, which DataTable rejects.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
        dtSMSColAdd()
        dsColAdd()
    End Sub

    Private Sub dsColAdd()
        ' Dropping every table first means index 0 is always the freshly added table.
        ds.Tables.Clear()
        ds.Tables.Add()
        ds.Tables(0).Columns.Add("Code")
        ds.Tables(0).Columns.Add("Code1")
        Call content()
    End Sub

    ''' <summary>
    ''' Fills exactly six rows, one brace token each, in a fixed order that matches the first six
    ''' columns of dtSMS.
    ''' </summary>
    Private Sub content()
        Dim i As Integer
        For i = 0 To 5
            ds.Tables(0).Rows.Add()
        Next

        ds.Tables(0).Rows(0).Item("Code") = "{AdmissionNo}"
        ds.Tables(0).Rows(1).Item("Code") = "{Name}"
        ds.Tables(0).Rows(2).Item("Code") = "{GName}"
        ds.Tables(0).Rows(3).Item("Code") = "{ScoreSheet}"
        ds.Tables(0).Rows(4).Item("Code") = "{Division}"
        ds.Tables(0).Rows(5).Item("Code") = "{Term}"
        ' Code1 starts as an empty string rather than DBNull, so reading it later needs no null
        ' check.
        For i = 0 To 5
            ds.Tables(0).Rows(i).Item("Code1") = ""
        Next
    End Sub

    Private Sub initForm()
        Call showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Columns are added without a type, so each holds String values; Clear here removes rows only.
    ''' </summary>
    Private Sub dtSMSColAdd()
        dtSMS.Clear()
        dtSMS.Columns.Add("AdmissionNo")
        dtSMS.Columns.Add("Name")
        dtSMS.Columns.Add("GName")
        dtSMS.Columns.Add("ScoreSheet")
        dtSMS.Columns.Add("Division")
        dtSMS.Columns.Add("Term")
        dtSMS.Columns.Add("CourseSubjectId1")
        dtSMS.Columns.Add("InValidMobNo")
        dtSMS.Columns.Add("Mark")
        dtSMS.Columns.Add("MarkInPer")
        dtSMS.Columns.Add("GradeName")
        dtSMS.Columns.Add("MobNo")
        dtSMS.Columns.Add("Email")
        dtSMS.Columns.Add("SMS")
        dtSMS.Columns.Add("MobCount")
        dtSMS.Columns.Add("MsgLen")
        dtSMS.Columns.Add("MsgCount")

    End Sub

    ''' <summary>
    ''' initGrid rebuilds only the columns, so rows are cleared afterwards and a single blank row is
    ''' left for entry.
    ''' </summary>
    Private Sub clrGrid()
        With dgvTrialMarkEntryRpt
            .Columns.Clear()
            Call initGrid()
            .Rows.Clear()
            .Rows.Add()
            .Columns(cxClassNo).ReadOnly = True
            .Columns(cxName).ReadOnly = True
            .Columns(cxAdmissionNo).ReadOnly = True
            .Columns(cxClassNo).ReadOnly = True
        End With
    End Sub

    Private Sub refreshForm()
        ' initGrid runs before refreshGrid here, so the check box column it shows is hidden again
        ' by refreshGrid.
        initCombo("")
        initGrid()
        refreshGrid()
        dt.Clear()
        StrAssessement = "NO"
        StrDivision = ""
        StrCourse = ""
        StrTerm = ""
        StrTrail = ""
        StrPart = ""
        StrSubject = ""
        StrGrade = ""
        StrCheck = "No"
        chkConsolidated.Checked = False
        chkAdmission.Checked = False
        RdnPromotional.Checked = True
        ShowHeaders = False
        btnSMS.Visible = gISSMSOption
        dt.Clear()
        tbSendSms.Visible = False
        smsTabRefresh()
        chkEmail.Visible = False
        chkSelectAll.Checked = False
        Call uEnableControls(True, btnSMS, cboCourse, CboDivison, cboTerm, cboSubject, chkAdmission, RdnPromotional, RdnTerm, RdnBoth, btnPrint, btnView, dgvTrialMarkEntryRpt, chkSelectAll)
        ' The SMS button stays disabled whenever the combined report option is selected.
        btnSMS.Enabled = IIf(RdnBoth.Checked = True, False, True)

    End Sub

    Private Sub refreshGrid()
        dgvTrialMarkEntryRpt.Rows.Clear()
        ' Adds 26 empty rows so the grid shows a full-height blank sheet before any data is
        ' loaded.
        dgvTrialMarkEntryRpt.Rows.Add(26)
        ' Adding rows makes a cell current and selected; this clears that highlight.
        dgvTrialMarkEntryRpt.CurrentCell.Selected = False
        dgvTrialMarkEntryRpt.Columns(cxCheckBox).Visible = False
        dgvTrialMarkEntryRpt.Columns(cxClassNo).ReadOnly = True
        dgvTrialMarkEntryRpt.Columns(cxName).ReadOnly = True
        dgvTrialMarkEntryRpt.Columns(cxAdmissionNo).ReadOnly = True
        dgvTrialMarkEntryRpt.Columns(cxClassNo).ReadOnly = True
    End Sub

    Private Sub initGrid()
        chkSelectAll.Checked = False
        dtRpt.Clear()
        dgvTrialMarkEntryRpt.Columns.Clear()
        Dim col As New DataGridViewCheckBoxColumn
        ' The check box column is inserted at position 0, ahead of the header columns, so the
        ' alignment call below targets it by index 0.
        dgvTrialMarkEntryRpt.Columns.Insert(0, col)
        col.HeaderText = ""
        udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 0)
        dgvTrialMarkEntryRpt.Columns(cxCheckBox).Visible = True
        With dgvTrialMarkEntryRpt
            Call uDgdfillHeader(dgvTrialMarkEntryRpt, "Cl No.", "Admnid", "Admn No.", "Name")
            Call uDgdSetColumnWidthAuto(dgvTrialMarkEntryRpt, 0, 7, 0, 10, 10)
            Call udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, 4)
            Call udgdColumnNotSortable(dgvTrialMarkEntryRpt, 1, 3, 4)
        End With
        dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Bold)
        dgvTrialMarkEntryRpt.ColumnHeadersHeight = 25
        dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    End Sub
End Class
