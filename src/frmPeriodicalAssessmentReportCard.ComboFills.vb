' Fills and refreshes a report-card form's selection controls, persists its print options, and
' opens a student picker. Course, division, term and periodic-assessment combos are filled as a
' cascade: each later query is filtered by the course, or course and term, already selected. A
' value of -99999 is treated as "nothing selected", and the query becomes WHERE 1=2, which returns
' no rows. Other routines read the course's periodic-assessment rows to set flags for which
' assessment kinds are present, and check whether the course is listed in USATabulationMethod.
' State such as strSelCont, containsPT_NB_SE, newTabulation and ninethOrTenthCourse is shared with
' the rest of the partial class, and options are stored through SaveFormSettings keyed by the
' form's Name.
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits Form

    ''' <summary>
    ''' Puts the form back to its starting state. Combos are filled first so that everything after
    ''' can read the course selection. The trackbar range of 10 to 100 is set before getFormValues,
    ''' so any value applied afterwards must fall inside it, because a TrackBar rejects values
    ''' outside Minimum and Maximum.
    ''' </summary>
    Private Sub refreshForm()

        initCombo()
        showdate = getParams("SHOW_DATE_REPORTCARD", conReg, Nothing)
        clearStdents()
        trackBar.Minimum = 10
        trackBar.Maximum = 100
        getFormValues()
        ' Built after getFormValues so it shows the value in force then; a value of 75 gives
        ' "Reduced to 75% of normal size".
        lblTrackBarValue.Text = "Reduced to " & trackBar.Value & "% of normal size"
        schoolMinPer = getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing)
        ' The separate-pass checkbox and the three PT/NB/SE combination radio buttons start
        ' disabled and unchecked; nothing in this method enables them again.
        chkSeperatePass.Enabled = False
        chkSeperatePass.Checked = False
        rdbPtAndNbAndSe.Enabled = False
        rdbPtAndNbOrSe.Enabled = False
        rdbPtOrNbOrSe.Enabled = False
        cboCourse.Select()
        lblProgressPercentage.Visible = False
        lblStudCount.Visible = False
        pgbTermRC.Visible = False
        ' Uploading is only offered when the global web-connectivity flag is set.
        If gISWebConnectivity = True Then
            btnUpload.Enabled = True
        Else

            btnUpload.Enabled = False
        End If

        'RALLEREL200
        uVisibleControls(False, rdbPPTorMAorPForSE, rdbPPTandMAorPForSE)
        uVisibleControls(True, rdbPtAndNbAndSe, rdbPtAndNbOrSe, rdbPtOrNbOrSe)

        headoftheInstitution = getParams("HEADOFTHEINSTITUTION", conReg, Nothing)
    End Sub

    ''' <summary>
    ''' Replaces dtGraph with a new empty table, discarding any earlier rows. Columns added by name
    ''' only are String-typed, so values stored in them are kept as text.
    ''' </summary>
    Private Sub getDtGraph()
        dtGraph = New DataTable
        dtGraph.Columns.Add("SubjectName")
        dtGraph.Columns.Add("MarkInPer")
        dtGraph.Columns.Add("MaxPer")
        dtGraph.Columns.Add("AvgPer")
    End Sub

    ''' <summary>
    ''' strSelCont is later passed to the picker as the pre-checked list, so clearing it means no
    ''' student starts checked.
    ''' </summary>
    Private Sub clearStdents()
        txtStudent.Text = ""
        strSelCont = ""
    End Sub

    ''' <summary>
    ''' The order matters: the division and term queries read cboCourse.SelectedValue, and the
    ''' assessment query also reads cboTerm.SelectedValue. Course must therefore be filled before
    ''' those, and term before assessment.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
        fillPeriodicalAssessment()
    End Sub

    Private Sub fillCourse()
        ' The old binding is dropped before the combo is refilled.
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        ' With no course chosen, the 1=2 condition is always false, so the division list gets no
        ' rows from the database.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' The course id is concatenated into the table clause; for course 3 this reads
            ' "Divisions WHERE CourseID=3", sorted by SlOrder.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        If cboCourse.SelectedValue <> -99999L Then
            ' Lists only terms that have at least one trial for some assessment of a subject in
            ' the course. It follows the chain CoursePart → CourseSubject →
            ' CourseSubjectAssessment → CourseSubjectTrial, joined to TermMaster and TrialMaster.
            ' DISTINCT keeps each term once even when many trials share it.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillPeriodicalAssessment()
        cboPeriodicalAssessment.DataSource = Nothing
        ' VB's And evaluates both comparisons. The list is filled only when both a term and a
        ' course are selected.
        If cboTerm.SelectedValue <> -99999L And cboCourse.SelectedValue <> -99999L Then
            ' USACoursePeriodicAssessment holds one row per assessment component (AssessmentId) of
            ' a periodic assessment, so DISTINCT collapses them to one entry per periodic
            ' assessment.
            ucboFillBySort("DISTINCT USACoursePeriodicAssessment.PeriodicAssessmentId", " USAPeriodicAssessment.PeriodicAssessment", "USAPeriodicAssessment INNER JOIN USACoursePeriodicAssessment ON USAPeriodicAssessment.PeriodicAssessmentId = USACoursePeriodicAssessment.PeriodicAssessmentId WHERE USACoursePeriodicAssessment.TermId=" & cboTerm.SelectedValue & " AND USACoursePeriodicAssessment.CourseId=" & cboCourse.SelectedValue, cboPeriodicalAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("PeriodicAssessmentId", "PeriodicAssessment", "USAPeriodicAssessment WHERE 1=2", cboPeriodicalAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub


    'Query to check whether the periodic assessment contains, periodic test,note book submission and subject enrichment activity
    Private Sub periodicAssContainsPtNbSe()
        ' Needs course, term and periodic assessment all selected. When the query returns no rows,
        ' containsPT_NB_SE is left at whatever value it already had.
        Dim dtPeriodicAssm As New DataTable
        strQry = "SELECT * FROM USACoursePeriodicAssessment WHERE CourseId=" & cboCourse.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " "
        dtPeriodicAssm = getDataTable(strQry, conSchool, Nothing)
        If dtPeriodicAssm.Rows.Count > 0 Then
            ' DataTable.Select filters the fetched rows in memory. The flag becomes True only if
            ' each of the three AssessmentIds appears at least once; rows for PT and NB without SE
            ' give False.
            Dim drPT() As DataRow = dtPeriodicAssm.Select("AssessmentId=" & gcnstPeriodicalTestId)
            Dim drNB() As DataRow = dtPeriodicAssm.Select("AssessmentId=" & gcnstNoteBookSubmissionId)
            Dim drSE() As DataRow = dtPeriodicAssm.Select("AssessmentId=" & gcnstSubjectEnrichmentActivityId)
            If drPT.Length > 0 And drNB.Length > 0 And drSE.Length > 0 Then
                containsPT_NB_SE = True
            Else
                containsPT_NB_SE = False
            End If
        End If
    End Sub

    'Query to check whether the periodic assessment contains pen paper test, multiple assessment, subject enrichment activity and portfolio
    Private Sub periodicAssContainsPpt_Ma_Pf_Se()
        ' Same pattern as the PT/NB/SE check, but all four kinds must be present. With no rows at
        ' all, containsPPt_MA_PF_SE is not changed.
        Dim dtPeriodicAssm As New DataTable
        strQry = "SELECT * FROM USACoursePeriodicAssessment WHERE CourseId=" & cboCourse.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & " "
        dtPeriodicAssm = getDataTable(strQry, conSchool, Nothing)
        If dtPeriodicAssm.Rows.Count > 0 Then
            Dim DR_PPT() As DataRow = dtPeriodicAssm.Select("AssessmentId=" & gcnstPenPaperTestId)
            Dim DR_MA() As DataRow = dtPeriodicAssm.Select("AssessmentId=" & gcnstMultipleAssessmentId)
            Dim DR_SE() As DataRow = dtPeriodicAssm.Select("AssessmentId=" & gcnstSubjectEnrichmentActivityId)
            Dim DR_PF() As DataRow = dtPeriodicAssm.Select("AssessmentId=" & gcnstPortfolioId)
            If DR_PPT.Length > 0 And DR_MA.Length > 0 And DR_SE.Length > 0 And DR_PF.Length > 0 Then
                containsPPt_MA_PF_SE = True
            Else
                containsPPt_MA_PF_SE = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same join as fillTerm, so the co-scholastic term choices match the main term list
    ''' for the course.
    ''' </summary>
    Private Sub fillco_Scholastic_Term()
        cbocoScholasticTerm.DataSource = Nothing
        If cboCourse.SelectedValue <> -99999L Then
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", " USATermMaster.TermName", "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue, cbocoScholasticTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cbocoScholasticTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    Private Sub fillSavedCo_Scholastic_Term()
        Dim course_9th As Integer = getCourseId(conSchool, gcnstCourseNine)
        Dim course_10th As Integer = getCourseId(conSchool, gcnstCourseTen)

        ' This method sets the flag to True unconditionally; saveFormValues writes
        ' SHOW_CO_SCHOLASTIC only while the flag is True.
        ninethOrTenthCourse = True

        'Fill the saved Co Scholastic Term
        chkShowCo_Scholastic_Subjects.Checked = getFormSettings(Name, "SHOW_CO_SCHOLASTIC", conReg, Nothing)
        chkShowCo_Scholastic_Subjects.Enabled = True
        ' The term combo is usable only when the saved setting turns co-scholastic subjects on;
        ' otherwise its current selection is left as it is.
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            cbocoScholasticTerm.Enabled = True
            ' With no saved term, the combo gets the -99999 "nothing selected" value instead.
            If getFormSettings(Name, "CO_CHOLASTIC_TERM", conReg, Nothing) = Nothing Then
                cbocoScholasticTerm.SelectedValue = (-99999L)
            Else
                cbocoScholasticTerm.SelectedValue = getFormSettings(Name, "CO_CHOLASTIC_TERM", conReg, Nothing)
            End If
        Else
            cbocoScholasticTerm.Enabled = False
        End If
    End Sub

    Private Sub newTabulationUsedCourses()
        ' Runs only when the academic-year check passes; otherwise newTabulation keeps its earlier
        ' value.
        If gAcademicYearDesc >= gls2019TabulationMethd Then
            strQry = "SELECT 1 FROM USATabulationMethod WHERE CourseId=" & cboCourse.SelectedValue
            cmd = New OleDbCommand(strQry, conSchool)
            ' ExecuteScalar returns Nothing when no row matches, so any row for the course in
            ' USATabulationMethod sets newTabulation to True.
            If cmd.ExecuteScalar() IsNot Nothing Then
                newTabulation = True
            Else
                newTabulation = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Two stages. First, optionally build a comma list of terminated students who have no final
    ''' marks for the chosen term and assessment. Then configure and show the modal student picker
    ''' with those students excluded.
    ''' </summary>
    Private Sub showStudents()
        Dim paramCmd As New OleDbCommand
        Dim datas As String = ""
        Dim termStr As String = ""
        Dim periodicalStr As String = ""

        ' With no term chosen, " 1=1 " keeps the WHERE clause valid without filtering on term; the
        ' same applies to the periodic assessment below.
        If cboTerm.SelectedValue <> -99999L Then
            termStr = " TermId=" & cboTerm.SelectedValue
        Else
            termStr = " 1=1 "
        End If
        If cboPeriodicalAssessment.SelectedValue <> -99999L Then
            periodicalStr = " PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue
        Else
            periodicalStr = " 1=1 "
        End If

        strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""Avoid_Terminated_Students_without_MarkEntry"") AND ((Params.SValue)=""True""))"
        paramCmd = New OleDbCommand(strQry, conReg)
        ' The exclusion runs only when a Params row exists with that key and the value "True",
        ' because ExecuteScalar returns Nothing when no row matches.
        If paramCmd.ExecuteScalar IsNot Nothing Then

            Dim dt As New DataTable
            ' Takes the terminated students of the whole course, across all divisions.
            strQry = " Select Students.AdmissionNo, Students.Name, Students.CourseID, Students.DivisionID, Students.TerminationStatus
                            From Students
                            Where (((Students.CourseID) = " & cboCourse.SelectedValue & ") And ((Students.TerminationStatus) = True))"
            dt = getDataTable(strQry, conSchool, Nothing)
            ' IsMarkEntry is a String column. A value of 1 marks a terminated student with no
            ' marks, who will be hidden from the picker.
            dt.Columns.Add("IsMarkEntry")
            If dt.Rows.Count > 0 Then

                ' The inner query totals each student's final marks for the selected term,
                ' assessment and course. Any student appearing in dtMark therefore has marks
                ' entered.
                strQry = "SELECT * FROM  (SELECT 
                  USAPeriodicAssessmentFinalMark.AdmissionNo,Name,SUM(USAPeriodicAssessmentFinalMark.TotalMark) AS TotalMark
                  FROM (USAPeriodicAssessmentFinal
                  INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId=USAPeriodicAssessmentFinalMark.PAFinalId)
                  INNER JOIN Students ON USAPeriodicAssessmentFinalMark.AdmissionNo=Students.AdmissionNo
                  WHERE " & termStr & " and " & periodicalStr & " AND CourseID=" & cboCourse.SelectedValue & " 
                  GROUP BY USAPeriodicAssessmentFinalMark.AdmissionNo,Name) A  
                  ORDER BY TotalMark DESC"

                Dim dtMark As DataTable
                dtMark = getDataTable(strQry, conSchool, Nothing)
                datas = ""

                Dim dtFiltered As New DataTable
                dtFiltered = dt.Clone

                If dtMark.Rows.Count > 0 Then

                    For i As Integer = 0 To dt.Rows.Count - 1
                        dt.Rows(i).Item("IsMarkEntry") = 0
                        ' The AdmissionNo is placed unquoted in the filter. Given terminated
                        ' students 101 and 102, and dtMark holding only 101, only 102 is copied to
                        ' dtFiltered.
                        If dtMark.Select("AdmissionNo = " & dt.Rows(i).Item("AdmissionNo")).Length = 0 Then
                            dt.Rows(i).Item("IsMarkEntry") = 1
                            Dim dr = dt.Rows(i)
                            dtFiltered.ImportRow(dr)
                        End If
                    Next

                Else
                    ' When nobody in the course has marks, every terminated student is marked for
                    ' exclusion.
                    For i As Integer = 0 To dt.Rows.Count - 1
                        dt.Rows(i).Item("IsMarkEntry") = 1
                        Dim dr = dt.Rows(i)
                        dtFiltered.ImportRow(dr)
                    Next
                End If

                ' Every row in dtFiltered was imported with IsMarkEntry = 1, so each admission
                ' number is appended, giving a list such as "102,105".
                If dtFiltered.Rows.Count > 0 Then
                    For i As Integer = 0 To dtFiltered.Rows.Count - 1
                        If dtFiltered.Rows(i).Item("IsMarkEntry") = 1 Then
                            datas = datas + dtFiltered.Rows(i).Item("AdmissionNo").ToString
                            datas = datas + If(i < dtFiltered.Rows.Count - 1, ",", String.Empty)
                        End If
                    Next

                End If

            End If
        End If
        ' frmSelectPanel1 is configured field by field and then shown modally, so execution waits
        ' here until the picker closes.
        With frmSelectPanel1
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''",
                               "''", "''", "''", "''")
            .currTable = "Students"
            .currOrderBy = "ClassNo,Name"
            .IsExtendedSearch = True  'RALLEREL200
            .currLeft = Me.Location.X + 105
            .currTop = Me.Location.Y + 140
            .currConn = conSchool
            ' Students are limited to the chosen division. Without both a course and a division,
            ' 1=2 shows no students at all.
            If cboCourse.SelectedValue <> -99999L And cboDivision.SelectedValue <> -99999L Then
                .currWhere = "Students.DivisionID=" & cboDivision.SelectedValue
            Else
                .currWhere = "1=2"
            End If
            If datas <> "" Then

                ' Appends the exclusion list, for example "Students.DivisionID=4 And
                ' ((Students.AdmissionNo) Not In (102,105)) ".
                .currWhere = .currWhere + " And ((Students.AdmissionNo) Not In (" + datas + ")) "

            End If

            .currFormHW(275, 600)
            .currCapName1 = "Name"
            .currCapName2 = "Admission No."
            .currCapName3 = "Class No."
            .currColWidth(15, 17, 8, _
                                0, 0, _
                                0, 0, _
                                0, 0, 0)
            .currCols = 4
            ' Students already selected earlier are passed in so the picker starts with them
            ' checked.
            .currCheck = strSelCont
            .currColNeeded = .currCapName3
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' studId is a comma-separated admission list. Splitting "101,102,103" gives three parts and
    ''' the text "3 Students Selected". A single part shows that student's name only while
    ''' strSelCont is non-empty; otherwise the box is cleared.
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)
        Dim selCount() As String = Split(studId, ",")
        If selCount.Length = 1 Then
            If strSelCont <> String.Empty Then
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= " & studId
                cmd = New OleDbCommand(strQry, conSchool)
                txtStudent.Text = cmd.ExecuteScalar()
            Else
                txtStudent.Text = ""
            End If
        Else
            txtStudent.Text = selCount.Length & " Students Selected"
        End If

        ' Logo and graph settings are reloaded after every selection change.
        getSchoolLogoSavedAndDefaultValues()
        getGraphSavedAndDefaultValues()


    End Sub

    ''' <summary>
    ''' Writes each option under the form's Name so it can be read back later. Checkbox and radio
    ''' states are passed as their Checked values, some converted with CStr.
    ''' </summary>
    Private Sub saveFormValues()
        SaveFormSettings(Name, "SCHOOL_NAME", chkSchoolName.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SCHOOL_LOGO", chkLogo.Checked, conReg, Nothing)
        SaveFormSettings(Name, "STUDENT_PHOTO", chkStudentPhoto.Checked, conReg, Nothing)
        SaveFormSettings(Name, "PRINCIPAL_SIGN", chkPrinciSignature.Checked, conReg, Nothing)
        SaveFormSettings(Name, "CLASS_TEACHER_SIGN", CStr(chkClassTeacherSignature.Checked), conReg, Nothing)
        SaveFormSettings(Name, "REMARKS", CStr(chkRemarks.Checked), conReg, Nothing)
        SaveFormSettings(Name, "CBSE_LOGO", CStr(chkCBSELogo.Checked), conReg, Nothing)

        SaveFormSettings(Name, "CBSE_LOGO_TOP", txtCbseLogoTop.Text, conReg, Nothing)
        SaveFormSettings(Name, "CBSE_LOGO_LEFT", txtCbseLogoLeft.Text, conReg, Nothing)
        SaveFormSettings(Name, "CBSE_LOGO_HEIGHT", txtCbseLogoHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "CBSE_LOGO_WIDTH", txtCbseLogoWidth.Text, conReg, Nothing)
        SaveFormSettings(Name, "REMARKS_HEIGHT", txtRemarksHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "MANUAL_H_W", rdbManualHW.Checked, conReg, Nothing)
        SaveFormSettings(Name, "AS_PER_PROPORTION", rdbAsPerProportion.Checked, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_HEIGHT", txtPhotoHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_WIDTH", txtPhotoWidth.Text, conReg, Nothing)
        SaveFormSettings(Name, "PROPOTION_HEIGHT", rdbStudentPhotoHeight.Checked, conReg, Nothing)
        SaveFormSettings(Name, "PROPOTION_WIDTH", rdbStudentPhotoWidth.Checked, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_HEIGHT_WIDTH", txtPhotoHeightWidth.Text, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_TOP", txtPhotoTop.Text, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_LEFT", txtPhotoLeft.Text, conReg, Nothing)
        SaveFormSettings(Name, "LOGO_HEIGHT", txtLogoHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "LOGO_WIDTH", txtLogoWidth.Text, conReg, Nothing)

        SaveFormSettings(Name, "LOGO_TOP", txtLogoLeft.Text, conReg, Nothing)
        SaveFormSettings(Name, "LOGO_LEFT", txtLogoTop.Text, conReg, Nothing)

        ' An empty placeholder box is stored as "0" rather than as an empty string.
        If txtLogoPlaceHolder.Text = "" Then
            SaveFormSettings(Name, "LOGO_HEIGHT_PLACEHOLDER", CStr(0), conReg, Nothing)
        Else
            SaveFormSettings(Name, "LOGO_HEIGHT_PLACEHOLDER", txtLogoPlaceHolder.Text, conReg, Nothing)
        End If
        SaveFormSettings(Name, "GRAPH_LEFT", txtGraphLeft.Text, conReg, Nothing)
        SaveFormSettings(Name, "GRAPH_HEIGHT", txtGraphHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "GRAPH_WIDTH", txtGraphWidth.Text, conReg, Nothing)
        SaveFormSettings(Name, "GRAPH_PATTERN", rdbPattern.Checked, conReg, Nothing)
        SaveFormSettings(Name, "GRAPH_COLOR", rdbColor.Checked, conReg, Nothing)

        SaveFormSettings(Name, "GRAPH_PERFORMANCE", rdbPerformanceGraph.Checked, conReg, Nothing)
        SaveFormSettings(Name, "GRAPH_COMPARISON", rdbComaprisonGraph.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_ONLY_GRADE", chkShowOnlyGrade.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_ONLY_MARK", chkShowMarkOnly.Checked, conReg, Nothing)

        SaveFormSettings(Name, "SHOW_ADDRESS", chkAddress.Checked, conReg, Nothing)
        'Co scholastic saving
        Dim course_9th As Integer = getCourseId(conSchool, gcnstCourseNine)
        Dim course_10th As Integer = getCourseId(conSchool, gcnstCourseTen)
        ' SHOW_CO_SCHOLASTIC is written only while ninethOrTenthCourse is True, but
        ' CO_CHOLASTIC_TERM is always written. That key's spelling must stay the same as the one
        ' read in fillSavedCo_Scholastic_Term.
        If ninethOrTenthCourse = True Then
            SaveFormSettings(Name, "SHOW_CO_SCHOLASTIC", chkShowCo_Scholastic_Subjects.Checked, conReg, Nothing)
        End If
        SaveFormSettings(Name, "CO_CHOLASTIC_TERM", cbocoScholasticTerm.SelectedValue, conReg, Nothing)

        SaveFormSettings(Name, "REPORT_NAME", txtReportName.Text, conReg, Nothing)

        saveSchoolLogoSavedAndDefaultValues()
        saveGraphSavedAndDefaultValues()


        SaveFormSettings(Name, "TRACKBAR_VAL", trackBar.Value, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_RANK", chkShowRank.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_PERCENTILE_RANK", chkShowPercentileRank.Checked, conReg, Nothing)
        ' The rank type is stored as one letter: "C" when course-wise rank is chosen, and "D" in
        ' every other case.
        If rdbCourseWiseRank.Checked = True Then
            SaveFormSettings(Name, "RANK_TYPE", "C", conReg, Nothing)
        Else
            SaveFormSettings(Name, "RANK_TYPE", "D", conReg, Nothing)
        End If

    End Sub
End Class
