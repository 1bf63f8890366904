' Sets up the final report card form's student selection and restores its saved layout options.
' showStudents may first build a list of terminated students who have no marks, then opens
' frmSelectPanel1 filtered by division with those students left out. loadStudents turns the
' selected id string into the student's name or a count in txtStudent. getFormValues reads each
' saved setting for this form from conReg into the option controls, fills defaults for empty
' values, and enables or disables dependent controls. getDtGraphTerm2 resets the shared
' dtGraphTerm2 table to an empty four-column layout.
Imports System.Data.OleDb

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces dtGraphTerm2 with a new empty table, so any earlier rows are dropped on each call;
    ''' columns added without a type hold strings.
    ''' </summary>
    Private Sub getDtGraphTerm2()
        dtGraphTerm2 = New DataTable
        dtGraphTerm2.Columns.Add("SubjectName")
        dtGraphTerm2.Columns.Add("MarkInPer")
        dtGraphTerm2.Columns.Add("MaxPer")
        dtGraphTerm2.Columns.Add("AvgPer")
    End Sub

    ''' <summary>
    ''' Builds the AvoidAdmnNo exclusion list first, then opens the student picker modally with a
    ''' WHERE clause that uses that list.
    ''' </summary>
    Private Sub showStudents()
        Dim cmdCBSE As New OleDbCommand
        Dim strAllTerm As String = ""
        ' Cleared on every call so exclusions from an earlier course or term don't leak into this
        ' search.
        AvoidAdmnNo = ""
        ' Picks the term filter for the marks query, e.g. with both flags set and cboTerm value 3
        ' this gives " TermId = 3"; a value of -99999 gives " 1=1 ", which matches every term;
        ' otherwise both gcnstTerm1Id and gcnstTerm2Id are used.
        If confirmCourse9Or10 And showSingleTermFor9And10 Then
            If cboTerm.SelectedValue <> -99999 Then
                strAllTerm = " TermId = " & cboTerm.SelectedValue
            Else
                strAllTerm = " 1=1 "
            End If
        Else
            strAllTerm = " TermId in (" & gcnstTerm1Id & "," & gcnstTerm2Id & ")"
        End If
        strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""Avoid_Terminated_Students_without_MarkEntry"") AND ((Params.SValue)=""True""))"
        Dim cmd As New OleDbCommand(strQry, conReg)
        ' ExecuteScalar returns Nothing when no row matches, so the exclusion step runs only when
        ' Params holds that key with SValue "True".
        Dim ret As Object = cmd.ExecuteScalar()
        If ret IsNot Nothing Then
            Dim dtTerStuds As New DataTable
            strQry = " Select Students.AdmissionNo, Students.Name, Students.CourseID, Students.DivisionID, Students.TerminationStatus
                            From Students
                            Where (((Students.CourseID) = " & cboCourse.SelectedValue & ") And ((Students.TerminationStatus) = True))"
            dtTerStuds = getDataTable(strQry, conSchool, Nothing)
            dtTerStuds.Columns.Add("IsMarkEntry")
            If dtTerStuds.Rows.Count > 0 Then
                ' The inner query groups by AdmissionNo and TermId, so a student can appear once
                ' per term; only whether any row exists for a student is used below.
                strQry = " SELECT * FROM (SELECT USACourseFinalOverAll.AdmissionNo,Sum(USACourseFinalTerm.TermMark) AS TotalMark " &
                         " FROM (Students INNER JOIN USACourseFinalOverAll ON Students.AdmissionNo = USACourseFinalOverAll.AdmissionNo) INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId " &
                         " WHERE CourseId=" & cboCourse.SelectedValue & " AND " & strAllTerm & " GROUP BY USACourseFinalOverAll.AdmissionNo,TermId)A ORDER BY TotalMark DESC "
                Dim dtStudMarkList As DataTable = getDataTable(strQry, conSchool, Nothing)
                Dim dt As New DataTable
                ' Clone copies the schema only, so dt starts empty and receives just the imported
                ' rows.
                dt = dtTerStuds.Clone()
                If dtStudMarkList.Rows.Count > 0 Then
                    For i = 0 To dtTerStuds.Rows.Count - 1
                        dtTerStuds.Rows(i)("IsMarkEntry") = 0
                        ' A terminated student with no mark row in the selected terms is flagged 1
                        ' before the row is imported, so the imported copy carries the flag.
                        Dim foundRows = dtStudMarkList.Select("AdmissionNo = " & dtTerStuds.Rows(i)("AdmissionNo"))
                        If (foundRows.Length = 0) Then
                            dtTerStuds.Rows(i)("IsMarkEntry") = 1
                            Dim dr As DataRow
                            dr = dtTerStuds.Rows(i)
                            dt.ImportRow(dr)
                        End If
                    Next
                Else
                    ' With no marks at all for the course, every terminated student of that course
                    ' is flagged and excluded.
                    For i = 0 To dtTerStuds.Rows.Count - 1
                        dtTerStuds.Rows(i)("IsMarkEntry") = 1
                        Dim dr As DataRow
                        dr = dtTerStuds.Rows(i)
                        dt.ImportRow(dr)
                    Next
                End If
                ' Joins the flagged admission numbers with commas, e.g. rows 101 and 105 give
                ' "101,105"; every row in dt was flagged 1 before import, so each one is added.
                If dt.Rows.Count > 0 Then
                    For i = 0 To dt.Rows.Count - 1
                        If dt.Rows(i)("IsMarkEntry") = 1 Then
                            AvoidAdmnNo = AvoidAdmnNo & dt.Rows(i)("AdmissionNo").ToString
                            AvoidAdmnNo &= If(i < dt.Rows.Count - 1, ",", String.Empty)
                        End If
                    Next
                End If
            End If
        End If

        With frmSelectPanel1
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Students"
            .currOrderBy = "ClassNo,Name"
            .IsExtendedSearch = True
            .currLeft = Location.X + 105
            .currTop = Location.Y + 140
            .currConn = conSchool
            ' VB's And evaluates both sides; unless both course and division differ from -99999,
            ' "1=2" makes the picker list empty.
            If cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue <> -99999 Then
                .currWhere = "Students.DivisionID=" & cboDivision.SelectedValue
            Else
                .currWhere = "1=2"
            End If
            If AvoidAdmnNo <> "" Then
                ' Appends the exclusion, e.g. "Students.DivisionID=4 And ((Students.AdmissionNo)
                ' Not In (101,105)) ".
                .currWhere = .currWhere & " And ((Students.AdmissionNo) Not In (" & AvoidAdmnNo & ")) "
            End If
            .currFormHW(275, 600)
            .currCapName1 = "Name"
            .currCapName2 = "Admission No."
            .currCapName3 = "Class No."
            .currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            .currCheck = strSelStudCont
            .currColNeeded = .currCapName3
            ' ShowDialog blocks here until the picker closes.
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Splits the comma-separated id list. One id loads that student's Name, and "12,15,20" shows
    ''' "3 Students Selected". VB's Split returns a one-element array for an empty string, so an
    ''' empty id takes the single-id branch, where strSelStudCont decides between the lookup and a
    ''' blank box.
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)
        Dim arrSplitId As Array
        arrSplitId = Split(studId, ",")
        If arrSplitId.Length = 1 Then
            If strSelStudCont <> String.Empty Then
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= " & studId
                cmd = New OleDbCommand(strQry, conSchool)
                ' CStr turns a Nothing result (no matching row) into an empty string.
                txtStudent.Text = CStr(cmd.ExecuteScalar)
            Else
                txtStudent.Text = ""
            End If
        Else
            txtStudent.Text = arrSplitId.Length & " Students Selected"
        End If
    End Sub

    ''' <summary>
    ''' Each value comes from getFormSettings keyed by this form's Name. Empty results fall back to
    ''' fixed defaults, and the checkbox states decide which dependent controls are enabled.
    ''' </summary>
    Private Sub getFormValues()
        chkSchoolName.Checked = getFormSettings(Name, "SCHOOL_NAME", conReg, Nothing)
        chkRemarks.Checked = getFormSettings(Name, "REMARKS", conReg, Nothing)
        chkPromotionalRemarks.Checked = getFormSettings(Name, "PRO_REMARKS", conReg, Nothing)
        chkAddress.Checked = getFormSettings(Name, "SHOW_ADDRESS", conReg, Nothing)
        chkPrinciSignature.Checked = getFormSettings(Name, "PRINCIPAL_SIGN", conReg, Nothing)
        chkClassTeacherSignature.Checked = getFormSettings(Name, "CLASS_TEACHER_SIGN", conReg, Nothing)
        chkShowTools.Checked = getFormSettings(Name, "SHOW_TOOLS", conReg, Nothing)
        ' A setting that equals Nothing counts as checked, so fill color and border default to on,
        ' unlike the other checkboxes.
        If getFormSettings(Name, "SHOW_FILL_COLOR", conReg, Nothing) = Nothing Or getFormSettings(Name, "SHOW_FILL_COLOR", conReg, Nothing) = True Then
            chkShowFillColor.Checked = True
        Else
            chkShowFillColor.Checked = False
        End If
        If getFormSettings(Name, "SHOW_BORDER", conReg, Nothing) = Nothing Or getFormSettings(Name, "SHOW_BORDER", conReg, Nothing) = True Then
            chkShowBorder.Checked = True
        Else
            chkShowBorder.Checked = False
        End If
        chkGradeOnly.Checked = getFormSettings(Name, "SHOW_GRADE_ONLY", conReg, Nothing)
        chkShowMarkOnly.Checked = getFormSettings(Name, "SHOW_MARK_ONLY", conReg, Nothing)
        ' Grade-only output forces the grand total off and locks it, so its saved value is
        ' ignored.
        If chkGradeOnly.Checked = True Then
            chkShowGrandTotal.Checked = False
            chkShowGrandTotal.Enabled = False
        Else
            chkShowGrandTotal.Checked = getFormSettings(Name, "SHOW_GRANDTOTAL", conReg, Nothing)
        End If
        chkShowCo_Scholastic_Subjects.Checked = getFormSettings(Name, "SHOW_CO_SCHOLASTIC", conReg, Nothing)
        ' The tools, best and average options depend on co-scholastic subjects; SHOW_TOOLS is read
        ' again here and forced off when co-scholastic is unchecked.
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            chkShowTools.Checked = getFormSettings(Name, "SHOW_TOOLS", conReg, Nothing)
            chkShowTools.Enabled = True
            chkBest.Enabled = True
            chkAvg.Enabled = True
        Else
            chkShowTools.Checked = False
            chkShowTools.Enabled = False
            chkBest.Enabled = False
            chkAvg.Enabled = False
        End If
        txtLogoPlaceHolder.Text = getFormSettings(Name, "LOGO_HEIGHT_PLACEHOLDER", conReg, Nothing)
        If String.IsNullOrWhiteSpace(txtLogoPlaceHolder.Text) Then
            txtLogoPlaceHolder.Text = 2
        End If
        ' Graph height fields are editable only when the graph is on, but their values are loaded
        ' either way, with 5 as the default for each.
        chkGraph.Checked = getFormSettings(Name, "GRPAH", conReg, Nothing)
        If chkGraph.Checked = True Then
            txtGraphHeight.Enabled = True
            txtGraphHeightPholder.Enabled = True
        Else
            txtGraphHeight.Enabled = False
            txtGraphHeightPholder.Enabled = False
        End If
        txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT", conReg, Nothing)
        txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT", conReg, Nothing)
        If txtGraphHeightPholder.Text = "" Then
            txtGraphHeightPholder.Text = 5
        End If
        If txtGraphHeight.Text = "" Then
            txtGraphHeight.Text = 5
        End If
        If getFormSettings(Name, "GRAPH_PATTERN", conReg, Nothing) = True Then
            rdbPattern.Checked = True
        Else
            rdbColor.Checked = True
        End If
        chkStudentPhoto.Checked = getFormSettings(Name, "STUDENT_PHOTO", conReg, Nothing)
        ' The manual height/width option is always selected, and the photo boxes receive defaults
        ' only when empty; they are not read from settings here.
        rdbManualHW.Checked = True
        If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
            txtPhotoTop.Text = 0.6
        End If
        If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
            txtPhotoLeft.Text = 14.5
        End If
        If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
            txtPhotoHeight.Text = 3
        End If
        If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
            txtPhotoWidth.Text = 2.5
        End If
        If String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
            txtPhotoHeightWidth.Text = 3
        End If
        chkCBSELogo.Checked = getFormSettings(Name, "CBSE_LOGO", conReg, Nothing)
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
        txtCbseLogoTop.Text = getFormSettings(Name, "CBSE_LOGO_TOP", conReg, Nothing)
        txtCbseLogoLeft.Text = getFormSettings(Name, "CBSE_LOGO_LEFT", conReg, Nothing)
        txtCbseLogoHeight.Text = getFormSettings(Name, "CBSE_LOGO_HEIGHT", conReg, Nothing)
        txtCbseLogoWidth.Text = getFormSettings(Name, "CBSE_LOGO_WIDTH", conReg, Nothing)
        If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then
            txtCbseLogoTop.Text = 0
        End If
        If String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then
            txtCbseLogoLeft.Text = 0
        End If
        If String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then
            txtCbseLogoHeight.Text = 2
        End If
        If String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then
            txtCbseLogoWidth.Text = 2.2
        End If
        chkLogo.Checked = getFormSettings(Name, "SCHOOL_LOGO", conReg, Nothing)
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
        txtLogoHeight.Text = getFormSettings(Name, "LOGO_HEIGHT", conReg, Nothing)
        txtLogoWidth.Text = getFormSettings(Name, "LOGO_WIDTH", conReg, Nothing)
        txtLogoLeft.Text = getFormSettings(Name, "LOGO_TOP", conReg, Nothing)
        txtLogoTop.Text = getFormSettings(Name, "LOGO_LEFT", conReg, Nothing)
        ' Logo defaults depend on whether the second logo is shown: with it, left 2.1 and width
        ' 14.1; without it, left 0 and width 16.2.
        If chkCBSELogo.Checked = True Then
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2.1
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 14.1
            End If
        Else
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 16.2
            End If
        End If
        txtRemarksHeight.Text = getFormSettings(Name, "REMARKS_HEIGHT", conReg, Nothing)
        If String.IsNullOrWhiteSpace(txtRemarksHeight.Text) Then
            txtRemarksHeight.Text = 2
        End If
        chkShowRank.Checked = getFormSettings(Name, "SHOW_RANK", conReg, Nothing)
        chkShowPercentileRank.Checked = getFormSettings(Name, "SHOW_PERCENTILE_RANK", conReg, Nothing)
        ' Rank type matters only when either rank option is on; "C" selects course-wise and any
        ' other value selects division-wise.
        If chkShowRank.Checked = True Or chkShowPercentileRank.Checked = True Then
            If getFormSettings(Name, "RANK_TYPE", conReg, Nothing) = "C" Then
                rdbCourseWiseRank.Checked = True
            Else
                rdbDivisionwiseRank.Checked = True
            End If
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
        Else
            rdbCourseWiseRank.Enabled = False
            rdbDivisionwiseRank.Enabled = False
        End If
        txtReportName.Text = getFormSettings(Name, "REPORT_NAME", conReg, Nothing)
        If txtReportName.Text = "" Then
            txtReportName.Text = "Final Report Card - Session " & gAcademicYearDesc
        End If
        ' A stored 0, which includes a missing setting, resets the zoom track bar to 100.
        Dim iTrackBar_Value As Integer = getFormSettings(Name, "TRACKBAR_VAL", conReg, Nothing)
        If iTrackBar_Value = 0 Then
            trackBar.Value = 100
        Else
            trackBar.Value = iTrackBar_Value
        End If
        ' A DBNull setting is read as 0, and 0 falls back to print option 1.
        Dim iPage As Integer = IIf(IsDBNull(getFormSettings(Name, "PRINT_PAGE", conReg, Nothing)) = True, 0, getFormSettings(Name, "PRINT_PAGE", conReg, Nothing))
        If iPage = 0 Then
            cboPrint.SelectedValue = 1
        Else
            cboPrint.SelectedValue = iPage
        End If

        ' Single page overrides the print selection made just above with option 1; otherwise
        ' double page is forced on, even when both settings were false.
        rdbSinglePage.Checked = getFormSettings(Name, "SINGLE_PAGE", conReg, Nothing)
        rdbDoublePage.Checked = getFormSettings(Name, "DOUBLE_PAGE", conReg, Nothing)
        If rdbSinglePage.Checked = True Then
            cboPrint.SelectedValue = 1
        Else
            rdbDoublePage.Checked = True
        End If
        ' Grade-only output disables and clears double page after the step above may have set it.
        If chkGradeOnly.Checked = True Then
            rdbDoublePage.Enabled = False
            rdbDoublePage.Checked = False
        End If
        ' CStr turns a Nothing setting into "", which falls to Case Else and clears both the
        ' average and best options.
        Select Case CStr(getFormSettings(Name, "SHOW_PART_2_3", conReg, Nothing))
            Case "AVG"
                chkAvg.Checked = True
            Case "BEST"
                chkBest.Checked = True
            Case Else
                chkAvg.Checked = False
                chkBest.Checked = False
        End Select
    End Sub
End Class
