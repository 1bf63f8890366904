' Picks the students for a final report card and restores this form's saved layout settings.
' showStudents first builds a list of admission numbers to hide: terminated students of the chosen
' course with no term marks, but only when the Params flag asks for it. It then configures the
' shared frmSelectPanel1 dialog with that list and the chosen division. loadStudents turns a
' comma-separated id string into the text shown in txtStudent. getFormValues reads each saved
' setting for this form from conReg and applies defaults and the enable/disable links between
' controls. The methods share strQry, cmd, AvoidAdmnNo and strSelStudCont.
Imports System.Data.OleDb

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    Private Sub showStudents()
        Dim cmb As New OleDbCommand
        Dim strWhere As String = ""
        ' Cleared on every call so exclusions from an earlier course or term never leak into this
        ' dialog.
        AvoidAdmnNo = ""

        ' Terms used for the mark check. When both course flags are set, only the chosen term
        ' counts, and -99999 in the combo drops the term filter. Otherwise terms 1 and 2 are both
        ' checked.
        If confirmCourse9Or10 And showSingleTermFor9And10 Then
            If cboTerm.SelectedValue <> -99999 Then
                strWhere = " TermId = " & cboTerm.SelectedValue
            Else
                strWhere = " 1=1 "
            End If
        Else
            strWhere = " TermId in (" & gcnstTerm1Id & "," & gcnstTerm2Id & ")"
        End If

        ' Returns a row only when the setting exists with SValue exactly "True". With no row,
        ' ExecuteScalar gives Nothing and the whole exclusion step is skipped.
        strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""Avoid_Terminated_Students_without_MarkEntry"") AND ((Params.SValue)=""True""))"
        Dim cmd = New OleDbCommand(strQry, conReg)
        If cmd.ExecuteScalar IsNot Nothing Then
            Dim dtStudList As DataTable = New DataTable()
            ' Only terminated students of the selected course are candidates for exclusion.
            strQry = " Select Students.AdmissionNo, Students.Name, Students.CourseID, Students.DivisionID, Students.TerminationStatus
                            From Students
                            Where (((Students.CourseID) = " & cboCourse.SelectedValue & ") And ((Students.TerminationStatus) = True))"
            dtStudList = getDataTable(strQry, conSchool, Nothing)
            ' Flag column: 1 marks a terminated student with no mark rows in the chosen terms. It
            ' is copied into dtFinalStudList by Clone below.
            dtStudList.Columns.Add("IsMarkEntry")
            If dtStudList.Rows.Count > 0 Then
                ' Grouped by admission number and term, so a student may appear once per term.
                ' Only whether any row exists is used below, not the totals or their order.
                strQry = " SELECT * FROM (SELECT USACourseFinalOverAll.AdmissionNo,Sum(USACourseFinalTerm.TermMark) AS TotalMark " &
                                " FROM (Students INNER JOIN USACourseFinalOverAll ON Students.AdmissionNo = USACourseFinalOverAll.AdmissionNo) INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId " &
                                " WHERE CourseId=" & cboCourse.SelectedValue & " AND " & strWhere &
                                " GROUP BY USACourseFinalOverAll.AdmissionNo,TermId)A ORDER BY TotalMark DESC "

                Dim dtMarkEntry As DataTable = getDataTable(strQry, conSchool, Nothing)

                Dim dtFinalStudList As DataTable = New DataTable()
                ' Clone copies the schema, including IsMarkEntry, but no rows.
                dtFinalStudList = dtStudList.Clone

                If dtMarkEntry.Rows.Count > 0 Then
                    For i As Integer = 0 To (dtStudList.Rows.Count - 1)
                        dtStudList.Rows(i).Item("IsMarkEntry") = 0
                        ' The admission number goes into the filter unquoted, so it must be
                        ' numeric. Example: terminated 101 and 102, with mark rows only for 101,
                        ' means only 102 is imported and excluded.
                        If dtMarkEntry.Select("AdmissionNo = " & dtStudList.Rows(i).Item("AdmissionNo")).Length = 0 Then
                            dtStudList.Rows(i).Item("IsMarkEntry") = 1
                            Dim dr1 As DataRow = dtStudList.Rows(i)
                            dtFinalStudList.ImportRow(dr1)
                        End If
                    Next
                Else
                    ' With no mark rows at all, every terminated student of the course is
                    ' excluded.
                    For i As Integer = 0 To (dtStudList.Rows.Count - 1)
                        dtStudList.Rows(i).Item("IsMarkEntry") = 1
                        Dim dr1 As DataRow = dtStudList.Rows(i)
                        dtFinalStudList.ImportRow(dr1)
                    Next
                End If

                ' Every row imported above has IsMarkEntry = 1, so a comma follows each number
                ' except the last, e.g. "102,105".
                If dtFinalStudList.Rows.Count > 0 Then
                    For i As Integer = 0 To (dtFinalStudList.Rows.Count - 1)
                        If dtFinalStudList.Rows(i).Item("IsMarkEntry") = 1 Then
                            AvoidAdmnNo += dtFinalStudList.Rows(i).Item("AdmissionNo").ToString
                            AvoidAdmnNo += If(i < dtFinalStudList.Rows.Count - 1, ",", String.Empty)
                        End If
                    Next

                End If
            End If

        End If

        Dim frmS As frmSelectPanel1
        ' Uses the form's default instance, so these property settings apply to the shared dialog
        ' object.
        frmS = frmSelectPanel1
        frmS.LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
        frmS.currTable = "Students"
        frmS.currOrderBy = "ClassNo,Name"
        frmS.IsExtendedSearch = True

        frmS.currLeft = Me.Location.X + 105
        frmS.currTop = Me.Location.Y + 140

        frmS.currConn = conSchool

        ' Both course and division must be chosen. Otherwise "1=2" matches nothing and the dialog
        ' opens with an empty list.
        If cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue <> -99999 Then
            frmS.currWhere = "Students.DivisionID=" & cboDivision.SelectedValue
        Else
            frmS.currWhere = "1=2"
        End If

        If AvoidAdmnNo <> "" Then
            ' The comma list is inserted as a NOT IN list, which again relies on numeric admission
            ' numbers.
            frmS.currWhere += " And ((Students.AdmissionNo) Not In (" & AvoidAdmnNo & ")) "
        End If

        frmS.currFormHW(275, 600)
        frmS.currCapName1 = "Name"
        frmS.currCapName2 = "Admission No."
        frmS.currCapName3 = "Class No."
        frmS.currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0)
        frmS.currCols = 4

        ' Passes the current selection string to the dialog.
        frmS.currCheck = strSelStudCont
        frmS.currColNeeded = frmS.currCapName3
        ' Modal, so the code waits here until the user closes the dialog.
        frmS.ShowDialog()
        frmS = Nothing
    End Sub

    ''' <summary>
    ''' Split always returns at least one element, so an empty string takes the single-id branch.
    ''' The text is cleared only when strSelStudCont is empty. Example: "101,102,103" shows "3
    ''' Students Selected".
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)
        Dim studInfo As Array
        studInfo = Split(studId, ",")
        If studInfo.Length = 1 Then
            If strSelStudCont <> String.Empty Then
                ' Single id: the student's name is looked up by admission number and shown.
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= " & studId
                cmd = New OleDbCommand(strQry, conSchool)
                txtStudent.Text = cmd.ExecuteScalar
            Else
                txtStudent.Text = ""
            End If
        Else
            txtStudent.Text = studInfo.Length & " Students Selected"
        End If
    End Sub

    ''' <summary>
    ''' Each getFormSettings call reads one key stored under this form's name from conReg. The
    ''' results go into Checked and Text through Visual Basic's implicit conversions.
    ''' </summary>
    Private Sub getFormValues()

        'School name label
        chkSchoolName.Checked = getFormSettings(Me.Name, "SCHOOL_NAME", conReg, Nothing)
        'Remarks label
        chkRemarks.Checked = getFormSettings(Me.Name, "REMARKS", conReg, Nothing)

        chkPromotionalRemarks.Checked = getFormSettings(Me.Name, "PRO_REMARKS", conReg, Nothing)

        'Address label
        chkAddress.Checked = getFormSettings(Me.Name, "SHOW_ADDRESS", conReg, Nothing)
        'Principal's signature
        chkPrinciSignature.Checked = getFormSettings(Me.Name, "PRINCIPAL_SIGN", conReg, Nothing)

        'Class teacher's signature
        chkClassTeacherSignature.Checked = getFormSettings(Me.Name, "CLASS_TEACHER_SIGN", conReg, Nothing)

        'Show tools
        chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", conReg, Nothing)

        'Show backcolor
        If CBool(getFormSettings(Me.Name, "SHOW_FILL_COLOR", conReg, Nothing) = Nothing) Or CBool(getFormSettings(Me.Name, "SHOW_FILL_COLOR", conReg, Nothing) = True) Then
            ' An unset setting (Nothing) counts the same as True, so fill colour starts on by
            ' default.
            chkShowFillColor.Checked = True
        Else
            chkShowFillColor.Checked = False
        End If

        'Show Border
        If CBool(getFormSettings(Me.Name, "SHOW_BORDER", conReg, Nothing) = Nothing) Or CBool(getFormSettings(Me.Name, "SHOW_BORDER", conReg, Nothing) = True) Then
            ' Same rule as fill colour: the border is on unless it was saved as off.
            chkShowBorder.Checked = True
        Else
            chkShowBorder.Checked = False
        End If

        'Show Grade Only
        chkGradeOnly.Checked = getFormSettings(Me.Name, "SHOW_GRADE_ONLY", conReg, Nothing)
        'Show Mark Only
        chkShowMarkOnly.Checked = getFormSettings(Me.Name, "SHOW_MARK_ONLY", conReg, Nothing)
        'Show GrandTotal
        If chkGradeOnly.Checked Then
            ' Grade-only output has no grand total, so the box is forced off and locked.
            chkShowGrandTotal.Checked = False
            chkShowGrandTotal.Enabled = False
        Else
            chkShowGrandTotal.Checked = getFormSettings(Me.Name, "SHOW_GRANDTOTAL", conReg, Nothing)
        End If


        'Co-Scholastic subjects
        chkShowCo_Scholastic_Subjects.Checked = getFormSettings(Me.Name, "SHOW_CO_SCHOLASTIC", conReg, Nothing)
        ' Tools, best and average are only usable with co-scholastic subjects. SHOW_TOOLS is read
        ' again here because the else branch would otherwise leave the value set earlier.
        If chkShowCo_Scholastic_Subjects.Checked Then
            chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", conReg, Nothing)
            chkShowTools.Enabled = True
            chkBest.Enabled = True
            chkAvg.Enabled = True
        Else
            chkShowTools.Checked = False
            chkShowTools.Enabled = False
            chkBest.Enabled = False
            chkAvg.Enabled = False
        End If

        txtLogoPlaceHolder.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", conReg, Nothing)
        ' Default placeholder height is 2 when nothing is saved.
        If String.IsNullOrWhiteSpace(txtLogoPlaceHolder.Text) Then txtLogoPlaceHolder.Text = 2
        'Graph
        chkGraph.Checked = getFormSettings(Me.Name, "GRPAH", conReg, Nothing)
        ' The graph size boxes are editable only while the graph is on.
        If chkGraph.Checked Then
            txtGraphHeight.Enabled = True
            txtGraphHeightPholder.Enabled = True
        Else
            txtGraphHeight.Enabled = False
            txtGraphHeightPholder.Enabled = False
        End If

        txtGraphHeight.Text = getFormSettings(Me.Name, "GRAPH_HEIGHT", conReg, Nothing)
        txtGraphHeightPholder.Text = getFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT", conReg, Nothing)
        ' Both graph sizes default to 5 when no value is saved.
        If txtGraphHeightPholder.Text = "" Then txtGraphHeightPholder.Text = 5
        If txtGraphHeight.Text = "" Then txtGraphHeight.Text = 5

        ' Only a stored True selects the pattern style. Anything else, including no value, selects
        ' colour.
        If getFormSettings(Me.Name, "GRAPH_PATTERN", conReg, Nothing) = True Then
            rdbPattern.Checked = True
        Else
            rdbColor.Checked = True
        End If

        chkStudentPhoto.Checked = getFormSettings(Me.Name, "STUDENT_PHOTO", conReg, Nothing)
        ' Manual height/width is always the starting mode on load.
        rdbManualHW.Checked = True

        ' The photo boxes are not read from settings here. They only get defaults when blank.
        If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then txtPhotoTop.Text = 0.6
        If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then txtPhotoLeft.Text = 14.5
        If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then txtPhotoHeight.Text = 3
        If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then txtPhotoWidth.Text = 2.5
        If String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then txtPhotoHeightWidth.Text = 3

        'CBSE logo
        chkCBSELogo.Checked = getFormSettings(Me.Name, "CBSE_LOGO", conReg, Nothing)
        ' The CBSE logo position boxes are editable only while that logo is enabled.
        If chkCBSELogo.Checked Then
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

        txtCbseLogoTop.Text = getFormSettings(Me.Name, "CBSE_LOGO_TOP", conReg, Nothing)
        txtCbseLogoLeft.Text = getFormSettings(Me.Name, "CBSE_LOGO_LEFT", conReg, Nothing)
        txtCbseLogoHeight.Text = getFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", conReg, Nothing)
        txtCbseLogoWidth.Text = getFormSettings(Me.Name, "CBSE_LOGO_WIDTH", conReg, Nothing)
        ' Defaults when nothing is saved: top 0, left 0, height 2, width 2.2.
        If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then txtCbseLogoTop.Text = 0
        If String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then txtCbseLogoLeft.Text = 0
        If String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then txtCbseLogoHeight.Text = 2
        If String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then txtCbseLogoWidth.Text = 2.2

        'School logo
        chkLogo.Checked = getFormSettings(Me.Name, "SCHOOL_LOGO", conReg, Nothing)
        If chkLogo.Checked Then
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

        txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT", conReg, Nothing)
        txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH", conReg, Nothing)
        txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_TOP", conReg, Nothing)
        txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_LEFT", conReg, Nothing)
        ' The school logo's default box depends on the CBSE logo. With it, left 2.1 plus width
        ' 14.1 ends at 16.2. Without it, the logo starts at 0 with width 16.2, so the right edge
        ' is the same either way.
        If chkCBSELogo.Checked Then
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then txtLogoTop.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then txtLogoLeft.Text = 2.1
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then txtLogoHeight.Text = 2
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 14.1
        Else
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then txtLogoTop.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then txtLogoLeft.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then txtLogoHeight.Text = 2
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 16.2

        End If


        txtRemarksHeight.Text = getFormSettings(Me.Name, "REMARKS_HEIGHT", conReg, Nothing)
        ' Default remarks height is 2.
        If String.IsNullOrWhiteSpace(txtRemarksHeight.Text) Then txtRemarksHeight.Text = 2

        'Rank
        chkShowRank.Checked = getFormSettings(Me.Name, "SHOW_RANK", conReg, Nothing)
        'Percentile Rank
        chkShowPercentileRank.Checked = getFormSettings(Me.Name, "SHOW_PERCENTILE_RANK", conReg, Nothing)

        ' Only "C" means course-wise rank. Any other value means division-wise. The choice is
        ' editable only when rank or percentile rank is shown.
        If chkShowRank.Checked Or chkShowPercentileRank.Checked Then
            If getFormSettings(Me.Name, "RANK_TYPE", conReg, Nothing) = "C" Then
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

        txtReportName.Text = getFormSettings(Me.Name, "REPORT_NAME", conReg, Nothing)
        ' Default title uses the current academic year description.
        If txtReportName.Text = "" Then txtReportName.Text = "Final Report Card - Session " & gAcademicYearDesc

        Dim trackBarVal As Integer = getFormSettings(Me.Name, "TRACKBAR_VAL", conReg, Nothing)
        ' Comparing an Integer with Nothing tests for 0, so a missing value and a saved 0 both
        ' give 100.
        If trackBarVal = Nothing Then
            trackBar.Value = 100
        Else
            trackBar.Value = trackBarVal
        End If

        ' A DBNull setting becomes 0. The next check then maps 0 to print value 1.
        Dim intPrintPage As Integer = IIf(IsDBNull(getFormSettings(Me.Name, "PRINT_PAGE", conReg, Nothing)), 0, getFormSettings(Me.Name, "PRINT_PAGE", conReg, Nothing))
        If intPrintPage = Nothing Then
            cboPrint.SelectedValue = 1
        Else
            cboPrint.SelectedValue = intPrintPage
        End If

        rdbSinglePage.Checked = getFormSettings(Me.Name, "SINGLE_PAGE", conReg, Nothing)
        rdbDoublePage.Checked = getFormSettings(Me.Name, "DOUBLE_PAGE", conReg, Nothing)

        ' Single page forces print value 1. Otherwise double page is checked, so after this step
        ' one of the two radios is selected.
        If rdbSinglePage.Checked Then
            cboPrint.SelectedValue = 1
        Else
            rdbDoublePage.Checked = True
        End If

        ' Grade-only output cannot use double-page layout.
        If chkGradeOnly.Checked Then
            rdbDoublePage.Enabled = False
            rdbDoublePage.Checked = False
        End If
        Dim showAVGBest As String = getFormSettings(Me.Name, "SHOW_PART_2_3", conReg, Nothing)
        ' "AVG" and "BEST" each check one box. Any other value clears both.
        If showAVGBest = "AVG" Then
            chkAvg.Checked = True
        ElseIf showAVGBest = "BEST" Then
            chkBest.Checked = True
        Else
            chkAvg.Checked = False
            chkBest.Checked = False
        End If

    End Sub

End Class
