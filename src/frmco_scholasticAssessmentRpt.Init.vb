' Builds the startup state of the scholastic assessment report form: the mark grid, the SMS
' working table and a placeholder table of message tokens. It also supplies helpers that turn the
' subject and trial combo selections into Id lists stored in each combo's Tag, and that look up
' grades from percentages. init fixes the order of setup. refreshForm resets the filters, the
' flags and the grid. findGrade reads grade bands from the database and addTotalPerStud writes the
' result into dt.
Imports System.Data.OleDb
Imports System.IO
Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class frmco_scholasticAssessmentRpt
    Inherits System.Windows.Forms.Form

    '/////////////////////////FILE-SCOPE VARIABLES///////////////////////////////
    ''' <summary>
    ''' refreshForm clears dt and resets the grid, so it must run after initForm and before the SMS
    ''' and placeholder tables are built.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
        dtSMSColAdd()
        dsColAdd()
    End Sub
    ''' <summary>
    ''' Clears Tables first so that Tables(0) is always the newly added table, which makes a repeat
    ''' call harmless.
    ''' </summary>
    Private Sub dsColAdd()
        ds.Tables.Clear()
        ds.Tables.Add()
        ds.Tables(0).Columns.Add("Code")
        ds.Tables(0).Columns.Add("Code1")
        content()
    End Sub
    ''' <summary>
    ''' Adds five rows but fills Code only in rows 0 to 3, so row 4 keeps a null Code. Code1 is set
    ''' to "" in all five rows. The four tokens match the first four column names of dtSMS.
    ''' </summary>
    Private Sub content()
        For i As Integer = 0 To 4
            ds.Tables(0).Rows.Add()
        Next
        ds.Tables(0).Rows(0).Item("Code") = "{AdmissionNo}"
        ds.Tables(0).Rows(1).Item("Code") = "{Name}"
        ds.Tables(0).Rows(2).Item("Code") = "{GName}"
        ds.Tables(0).Rows(3).Item("Code") = "{ScoreSheet}"
        For i As Integer = 0 To 4
            ds.Tables(0).Rows(i).Item("Code1") = ""
        Next
    End Sub


    Private Sub initForm()
        showTitleIcon(Me)
    End Sub


    ''' <summary>
    ''' Clear removes rows but not columns, so this must run once per dtSMS instance. A second call
    ''' would add duplicate column names, which DataTable rejects.
    ''' </summary>
    Private Sub dtSMSColAdd()
        dtSMS.Clear()
        dtSMS.Columns.Add("AdmissionNo")
        dtSMS.Columns.Add("Name")
        dtSMS.Columns.Add("GName")
        dtSMS.Columns.Add("ScoreSheet")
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
    ''' initGrid already clears the columns again, and then a single blank row is added. This
    ''' differs from refreshGrid, which adds 26 rows.
    ''' </summary>
    Private Sub clrGrid()
        With dgvTrialMarkEntryRpt
            .Columns.Clear()
            Call initGrid()
            .Rows.Clear()
            .Rows.Add()
            .Columns(cxTrailEnryId).ReadOnly = True
            .Columns(cxClassNo).ReadOnly = True
            .Columns(cxName).ReadOnly = True
            .Columns(cxAdmissionNo).ReadOnly = True
            .Columns(cxClassNo).ReadOnly = True
        End With
    End Sub

    Private Sub getSubjectId()

        cboSubject.Tag = ""

        ' When the value is -9999, the Ids of every item after the header are joined. For example,
        ' items with Ids 5, 7 and 9 give Tag "5,7,9". The value -9998 takes customCourseId
        ' instead.
        If cboSubject.SelectedValue = -9999 Then
            For i As Integer = 1 To cboSubject.Items.Count - 1 'first item is header
                If i = 1 Then
                    Dim oRowView As DataRowView = cboSubject.Items(i)
                    cboSubject.Tag = oRowView.Item("Id").ToString
                Else
                    Dim oRowView As DataRowView = cboSubject.Items(i)
                    cboSubject.Tag += "," & oRowView.Item("Id").ToString
                End If
            Next
        ElseIf cboSubject.SelectedValue = -9998 Then
            cboSubject.Tag = customCourseId
        Else
            cboSubject.Tag = cboSubject.SelectedValue
        End If

    End Sub

    Private Sub getTrialId()

        cboTrial.Tag = ""

        ' Same scheme as getSubjectId, but the Ids are joined with ", ", so Ids 5, 7 and 9 give
        ' "5, 7, 9".
        If cboTrial.SelectedValue = -9999 Then
            For i As Integer = 1 To cboTrial.Items.Count - 1 'first item is header
                If i = 1 Then
                    Dim oRowView As DataRowView = cboTrial.Items(i)
                    cboTrial.Tag = oRowView.Item("Id").ToString
                Else
                    Dim oRowView As DataRowView = cboTrial.Items(i)
                    cboTrial.Tag += ", " & oRowView.Item("Id").ToString
                End If
            Next
        ElseIf cboTrial.SelectedValue = -9998 Then
            cboTrial.Tag = customCourseId
        Else
            cboTrial.Tag = cboTrial.SelectedValue
        End If

    End Sub


    Private Sub refreshForm()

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

        ' The admission-number checkbox is checked only when the stored setting equals exactly 1.
        ' Any other value leaves it cleared.
        If getFormSettings(Me.Name, "SHOW-ADMNNO-FAREPORT", conReg, Nothing) = 1 Then
            chkAdmission.Checked = True
        Else
            chkAdmission.Checked = False
        End If

        ShowHeaders = False
        chkGrade.Checked = False
        btnSMS.Visible = gISSMSOption
        dt.Clear()
        tbSendSms.Visible = False
        smsTabRefresh()
        chkEmail.Visible = False
        chkSelectAll.Checked = False

        ' Re-enables the filter controls, the buttons and the grid in a single call.
        uEnableControls(True, cboAssessment, btnSMS, cboCourse, CboDivison, cboTerm, cboTrial, cboSubject, chkAdmission, chkGrade, cboPart, btnPrint, btnView, dgvTrialMarkEntryRpt, chkSelectAll)

    End Sub

    '/////////////////////////REFRESH GRID///////////////////////////////
    Private Sub refreshGrid()
        With dgvTrialMarkEntryRpt
            .Rows.Clear()
            .Rows.Add(26)
            ' Clears the selection highlight on the current cell.
            .CurrentCell.Selected = False

            ' Runs after initGrid in refreshForm, so the checkbox column ends up hidden whatever
            ' initGrid decided.
            .Columns(cxCheckBox).Visible = False
            .Columns(cxTrailEnryId).ReadOnly = True
            .Columns(cxClassNo).ReadOnly = True
            .Columns(cxName).ReadOnly = True
            .Columns(cxAdmissionNo).ReadOnly = True
            .Columns(cxClassNo).ReadOnly = True

        End With


    End Sub

    '/////////////////////////REFRESH GRID///////////////////////////////
    '////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////
    '/////////////////////////INIT GRID/////////////////////////////////////////
    Private Sub initGrid()

        dgvTrialMarkEntryRpt.Columns.Clear()
        Dim chk As New DataGridViewCheckBoxColumn()
        ' The checkbox column goes in at index 0 ahead of the header columns added below.
        dgvTrialMarkEntryRpt.Columns.Insert(0, chk)
        chk.HeaderText = "Select "
        ' Visibility of the checkbox column depends on whether smsOption equals this fixed string.
        If smsOption = "}xƒŠ|" Then
            dgvTrialMarkEntryRpt.Columns(cxCheckBox).Visible = False
        Else
            dgvTrialMarkEntryRpt.Columns(cxCheckBox).Visible = True
        End If

        With dgvTrialMarkEntryRpt
            uDgdfillHeader(dgvTrialMarkEntryRpt, New String() _
            {"TrailEnryId", "Cl No.", "Admn No.", "Name"})

            uDgdSetColumnWidthAuto(dgvTrialMarkEntryRpt, 0, 0, 2, 4, 4)

            uDgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, 4)
            uDgdColumnNotSortable(dgvTrialMarkEntryRpt, 2, 4, 3)

            .ColumnHeadersDefaultCellStyle.Font = New Font(DefaultFont, FontStyle.Bold)
            .ColumnHeadersHeight = 25
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        End With

    End Sub

    '/////////////////////////INIT GRID/////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////
    '////////////////////////////////////////////////////////////////////////////

    Private Function getGrade() As DataTable
        ' Uses the GradeTypeId found by getPartId. When no part row matches, this is 0.
        Dim pid As Integer = getPartId()
        Return getDataTable("SELECT GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, " _
                            + "USAGradeMaster.MaxPercentage  FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & pid, conSchool, Nothing)
    End Function
    ''' <summary>
    ''' Despite the name, returns the part's GradeTypeId for the selected part and course. If no row
    ''' matches, the function returns the Integer default 0.
    ''' </summary>
    Private Function getPartId() As Integer
        Dim strpl As String = "SELECT PartId,GradeTypeId,EntryMethod" _
                + " FROM USACoursePart WHERE PartId=" & cboPart.SelectedValue & " and CourseId=" & cboCourse.SelectedValue
        Dim dtlo As DataTable = getDataTable(strpl, conSchool, Nothing)
        If dtlo.Rows.Count > 0 Then
            getPartId = CInt(dtlo.Rows(0).Item("GradeTypeId"))
        End If
    End Function
    Private Function findGrade(ByVal percent As String) As String
        Dim dr() As DataRow
        ' Builds a DataTable.Select filter with inclusive bounds. For example, percent "72.5"
        ' gives "MinPercentage<=72.5 AND MaxPercentage>=72.5". Each call queries the grade table
        ' again. When bands share a boundary, the first matching row wins. With no match, the
        ' String result stays Nothing.
        dr = getGrade().Select("MinPercentage<=" & percent & " AND MaxPercentage>=" & percent)
        If dr.Count > 0 Then
            findGrade = dr(0)("GradeName")
        End If
    End Function
    Private Sub addTotalPerStud(per As String, Admn As String, Grade As String)
        ' Scans every row rather than stopping at the first match, so all rows with the same
        ' admission number get the total and grade. Rows with a null AdmissionNo are skipped
        ' before the comparison.
        For i As Integer = 0 To dt.Rows.Count - 1
            If Not IsDBNull(dt.Rows(i).Item("AdmissionNo")) Then
                If dt.Rows(i).Item("AdmissionNo") = Admn Then
                    dt.Rows(i).Item("TotalPer") = per
                    dt.Rows(i).Item("TotalGr") = Grade
                End If
            End If
        Next
    End Sub
End Class
