' Saves the trial report card's layout settings and lets the user pick which students to print
' for. saveFormValues writes checkbox, radio-button and textbox states through
' mdlGeneral.SaveFormSettings, keyed by the form's Name, over conReg. It then calls the graph,
' logo and photo helpers. The logo helper files its geometry under one of nine key suffixes,
' chosen from assessmentCount and the mark, grade-only and graph options, so each layout
' combination keeps its own logo size and position. showStudents builds a filter, can exclude
' terminated students with no marks, and opens frmSelectPanel1 with it; loadStudents then
' summarizes the comma-separated selection in txtStudent.
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The branches are tested top to bottom and the first match wins, so their order matters. For
    ''' any count of zero or more, exactly one case applies. For example, 3 assessments with "both
    ''' actual and converted" unchecked and the graph off fall past cases 2 to 6 and land in case 7.
    ''' </summary>
    Private Sub saveSchoolLogoSavedAndDefaultValues()

        ' Case 1 looks only at the count, so with zero or one assessment the mark, grade and graph
        ' options do not change which keys are written.
        If assessmentCount = 0 Or assessmentCount = 1 Then
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE1", txtLogoHeight.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE1", txtLogoWidth.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_LEFT_CASE1", txtLogoLeft.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_TOP_CASE1", txtLogoTop.Text, conReg, Nothing)

        ElseIf assessmentCount > 1 And assessmentCount < 4 And rdbBothActualAnConverted.Checked = True And chkShowOnlyGrade.Checked = False And chkGraph.Checked = True Then
            'Case 2
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE2", txtLogoHeight.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE2", txtLogoWidth.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_LEFT_CASE2", txtLogoLeft.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_TOP_CASE2", txtLogoTop.Text, conReg, Nothing)

        ElseIf assessmentCount > 1 And assessmentCount < 5 And rdbBothActualAnConverted.Checked = False And chkShowOnlyGrade.Checked = False And chkGraph.Checked = True Then
            'Case 3
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE3", txtLogoHeight.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE3", txtLogoWidth.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_LEFT_CASE3", txtLogoLeft.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_TOP_CASE3", txtLogoTop.Text, conReg, Nothing)

        ElseIf assessmentCount > 3 And rdbBothActualAnConverted.Checked = True And chkShowOnlyGrade.Checked = False Then
            'Case 4
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE4", txtLogoHeight.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE4", txtLogoWidth.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_LEFT_CASE4", txtLogoLeft.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_TOP_CASE4", txtLogoTop.Text, conReg, Nothing)

        ElseIf assessmentCount > 4 And rdbBothActualAnConverted.Checked = False And chkShowOnlyGrade.Checked = False Then
            'Case 5
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE5", txtLogoHeight.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE5", txtLogoWidth.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_LEFT_CASE5", txtLogoLeft.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_TOP_CASE5", txtLogoTop.Text, conReg, Nothing)

        ElseIf assessmentCount > 1 And chkShowOnlyGrade.Checked = True And chkGraph.Checked = True Then
            'Case 6
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE6", txtLogoHeight.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE6", txtLogoWidth.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_LEFT_CASE6", txtLogoLeft.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_TOP_CASE6", txtLogoTop.Text, conReg, Nothing)

        ElseIf assessmentCount <= 4 And chkGraph.Checked = False And chkShowOnlyGrade.Checked = False And rdbBothActualAnConverted.Checked = False Then
            'Case 7
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE7", txtLogoHeight.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE7", txtLogoWidth.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_LEFT_CASE7", txtLogoLeft.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_TOP_CASE7", txtLogoTop.Text, conReg, Nothing)

        ElseIf assessmentCount > 1 And assessmentCount < 4 And rdbBothActualAnConverted.Checked = True And chkShowOnlyGrade.Checked = False And chkGraph.Checked = False Then
            'Case 8
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE8", txtLogoHeight.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE8", txtLogoWidth.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_LEFT_CASE8", txtLogoLeft.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_TOP_CASE8", txtLogoTop.Text, conReg, Nothing)

        ElseIf assessmentCount > 1 And chkShowOnlyGrade.Checked = True And chkGraph.Checked = False Then
            'Case 9
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE9", txtLogoHeight.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE9", txtLogoWidth.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_LEFT_CASE9", txtLogoLeft.Text, conReg, Nothing)
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_TOP_CASE9", txtLogoTop.Text, conReg, Nothing)

        End If

    End Sub


    Private Sub showStudents()
        Dim cmd As New OleDbCommand
        Dim dtbMarkEntry As DataTable

        Dim dblConversionCriteria As Decimal
        Dim strExceptCondition As String = ""
        Dim strConditionSubjectAssessmentCriteria As String = ""
        Dim strAvoidAdmNoForMarkEntry As String = ""
        Dim dtbStudents As DataTable = Nothing
        ' A SelectedValue of -99999 skips the term filter. "1=1" keeps the later "AND" chain valid
        ' without an extra branch.
        If Not cboTerm.SelectedValue = -99999 Then
            strExceptCondition = " USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue
        Else
            strExceptCondition = " 1=1 "
        End If
        ' strSelAssessment is pasted straight into the IN list, so it must already be a
        ' comma-separated list of trial ids.
        If strSelAssessment <> "" Then
            strConditionSubjectAssessmentCriteria = " USACourseSubjectTrial.TrialId IN (" & strSelAssessment & ") "
        Else
            strConditionSubjectAssessmentCriteria = " 1=1 "
        End If


        ' Looks up the Avoid_Terminated_Students_without_MarkEntry flag. ExecuteScalar returns
        ' Nothing when no row has SValue "True", so the exclusion work below runs only when the
        ' flag is on.
        strQry = "Select Params.SKey, Params.SValue" & vbCrLf & _
                  "                            FROM Params" & vbCrLf & _
                            "                            WHERE (((Params.SKey)=""Avoid_Terminated_Students_without_MarkEntry"") AND ((Params.SValue)=""True""))"
        cmd = New OleDbCommand(strQry, conReg)
        If Not cmd.ExecuteScalar Is Nothing Then
            dtbStudents = New DataTable
            ' Collects the terminated students of the selected course. These are the only
            ' candidates for exclusion.
            strQry = " Select Students.AdmissionNo, Students.Name, Students.CourseID, Students.DivisionID, Students.TerminationStatus" & vbCrLf &
                            "                            From Students" & vbCrLf &
                            "                            Where (((Students.CourseID) = " & cboCourse.SelectedValue & ") And ((Students.TerminationStatus) = True))"
            dtbStudents = getDataTable(strQry, conSchool, Nothing)
            ' The added column gets no type, so it is a String column. It holds the 1/0 marker for
            ' "no mark entry found".
            dtbStudents.Columns.Add("IsMarkEntry")
            If dtbStudents.Rows.Count > 0 Then
                dblConversionCriteria = getParams("UASASSESSMENTCONVERTIONMARK", conReg, Nothing)
                ' For each student, every mark is scaled as Mark/MaxMark times the conversion
                ' value and summed. For example, 40 out of 50 with a conversion value of 100 adds
                ' 80. The sum is limited to the course, the term and assessment filters,
                ' report-card subjects and promotion-counted assessments. Below, only whether an
                ' AdmissionNo appears is used, not the total.
                strQry = " SELECT A.AdmissionNo, A.TotalMark  ,Name" & vbCrLf &
                       "                       FROM (SELECT  USATrialMarkEntryDet.AdmissionNo,Name,SUM( ([USATrialMarkEntryDet].[Mark]/ [USACourseSubjectTrial].[MaxMark])*" & dblConversionCriteria & " ) as TotalMark" & vbCrLf &
                       "			           FROM (((((USATrialMarkEntry           " & vbCrLf &
                       "			           INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId=USATrialMarkEntryDet.TrialEntryId)" & vbCrLf &
                       "		               INNER JOIN Students ON  USATrialMarkEntryDet.AdmissionNo=Students.AdmissionNo)" & vbCrLf &
                       "			           INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId=USACourseSubjectTrial.CourseSubjectTrialId)" & vbCrLf &
                       "			           INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)" & vbCrLf &
                       "			           INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)" & vbCrLf &
                       "			           INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId " & vbCrLf &
                       "			           WHERE CourseID=" & cboCourse.SelectedValue & " AND " & strExceptCondition & " AND " & strConditionSubjectAssessmentCriteria & "AND USACourseSubject.ReportCardSubject='Y' AND USACourseSubjectAssessment.ConsiderPromotion='Y'" & vbCrLf &
                       "                       GROUP BY USATrialMarkEntryDet.AdmissionNo,Name)  AS A " & vbCrLf &
                       "                       GROUP BY A.AdmissionNo, A.TotalMark,Name " & vbCrLf &
                       "                       ORDER BY A.TotalMark DESC;"
                dtbMarkEntry = getDataTable(strQry, conSchool, Nothing)
                strAvoidAdmNoForMarkEntry = ""
                Dim DTB As DataTable = New DataTable
                ' Clone copies only the schema, including the added IsMarkEntry column, so DTB
                ' starts empty and collects only the flagged students.
                DTB = dtbStudents.Clone

                If dtbMarkEntry.Rows.Count > 0 Then
                    For x As Integer = 0 To dtbStudents.Rows.Count - 1
                        dtbStudents.Rows(x).Item("IsMarkEntry") = 0
                        ' The DataTable.Select filter is "AdmissionNo = n". An empty result means
                        ' this terminated student has no summed marks under the current filters.
                        If dtbMarkEntry.Select("AdmissionNo = " & dtbStudents.Rows(x).Item("AdmissionNo")).Length = 0 Then
                            dtbStudents.Rows(x).Item("IsMarkEntry") = 1
                            Dim dr As DataRow = dtbStudents.Rows(x)
                            DTB.ImportRow(dr)
                        End If
                    Next
                Else
                    ' With no mark rows at all, every terminated student of the course is flagged
                    ' and excluded.
                    For x As Integer = 0 To dtbStudents.Rows.Count - 1
                        dtbStudents.Rows(x).Item("IsMarkEntry") = 1
                        Dim dr As DataRow = dtbStudents.Rows(x)
                        DTB.ImportRow(dr)
                    Next
                End If
                ' Joins the flagged admission numbers into a comma list with no trailing comma.
                ' For example, rows 101 and 205 give "101,205". Every row in DTB was imported with
                ' the flag set to 1.
                If DTB.Rows.Count > 0 Then
                    For i As Integer = 0 To DTB.Rows.Count - 1
                        If DTB.Rows(i).Item("IsMarkEntry") = 1 Then
                            strAvoidAdmNoForMarkEntry = strAvoidAdmNoForMarkEntry + DTB.Rows(i).Item("AdmissionNo").ToString
                            strAvoidAdmNoForMarkEntry = strAvoidAdmNoForMarkEntry + If(i < DTB.Rows.Count - 1, ",", String.Empty)
                        End If
                    Next
                End If
            End If
        End If

        ' Sets up the shared selection panel before it is shown. The column names passed here are
        ' the fields it lists from Students.
        With frmSelectPanel1
            Call .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Students"
            .currOrderBy = "ClassNo,Name"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 80
            .currTop = Me.Location.Y + 140
            .currConn = conSchool
            ' If either the course or the division is -99999, "1=2" makes the panel list no
            ' students.
            If cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue <> -99999 Then
                .currWhere = "Students.DivisionID=" & cboDivision.SelectedValue
            Else
                .currWhere = "1=2"
            End If
            ' The exclusion list is appended as NOT IN, so terminated students without marks never
            ' appear for selection.
            If strAvoidAdmNoForMarkEntry <> "" Then
                .currWhere = .currWhere & " And ((Students.AdmissionNo) Not In (" & strAvoidAdmNoForMarkEntry & ")) "
            End If

            .currFormHW(275, 600)
            .currCapName1 = "Name"
            .currCapName2 = "Admission No."
            .currCapName3 = "Class No."
            .currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            ' The current selection string strSelCont is handed to the panel. ShowDialog then
            ' blocks until the panel is closed.
            .currCheck = strSelCont
            .currColNeeded = .currCapName3
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Split of an empty string still gives one element, so a length of 1 means either one student
    ''' or none. strSelCont tells the two apart. For example, "12,15,20" shows "3 Students
    ''' Selected".
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)
        Dim arrSelCont As Array
        arrSelCont = Split(studId, ",")
        If arrSelCont.Length = 1 Then
            If strSelCont <> "" Then
                ' A single id is concatenated into the query unquoted, so AdmissionNo is treated
                ' as numeric. The scalar result, the student's name, goes straight into
                ' txtStudent.
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= " & studId
                cmd = New OleDbCommand(strQry, conSchool)
                txtStudent.Text = cmd.ExecuteScalar
            Else
                txtStudent.Text = ""
            End If
        Else
            txtStudent.Text = arrSelCont.Length & " Students Selected"
        End If
    End Sub

    ''' <summary>
    ''' Each setting is stored under this form's Name, with checkbox and radio states passed as
    ''' their Checked values. The helper calls come last, so they read the same control states saved
    ''' here.
    ''' </summary>
    Private Sub saveFormValues()
        mdlGeneral.SaveFormSettings(Me.Name, "SCHOOL_NAME", chkSchoolName.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "SCHOOL_LOGO", chkLogo.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "STUDENT_PHOTO", chkStudentPhoto.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "PRINCIPAL_SIGN", chkPrinciSignature.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "CLASS_TEACHER_SIGN", chkClassTeacherSignature.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "REMARKS", chkRemarks.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "REMARKS_HEIGHT", txtRemarksHeight.Text, conReg, Nothing)

        mdlGeneral.SaveFormSettings(Me.Name, "CBSE_LOGO", chkCBSELogo.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "CBSE_LOGO_TOP", txtCbseLogoTop.Text, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "CBSE_LOGO_LEFT", txtCbseLogoLeft.Text, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", txtCbseLogoHeight.Text, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "CBSE_LOGO_WIDTH", txtCbseLogoWidth.Text, conReg, Nothing)

        mdlGeneral.SaveFormSettings(Me.Name, "ACTUAL_MARK", rdbActualMark.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "CONVERTED_TO_MARK", rdbConvertedTo.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "BOTH_ACTUAL_CONVERTEDTO", rdbBothActualAnConverted.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "SHOW_TOTAL", chkShowTotal.Checked, conReg, Nothing)

        mdlGeneral.SaveFormSettings(Me.Name, "MANUAL_H_W", rdbManualHW.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "AS_PER_PROPORTION", rdbAsPerProportion.Checked, conReg, Nothing)
        ' Only the dimension whose radio is checked is saved. The other key keeps whatever value
        ' it held before.
        If rdbStudentPhotoHeight.Checked = True Then
            mdlGeneral.SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT", txtPhotoHeightWidth.Text, conReg, Nothing)
        ElseIf rdbStudentPhotoWidth.Checked = True Then
            mdlGeneral.SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH", txtPhotoHeightWidth.Text, conReg, Nothing)
        End If

        mdlGeneral.SaveFormSettings(Me.Name, "PROPOTION_HEIGHT", rdbStudentPhotoHeight.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "PROPOTION_WIDTH", rdbStudentPhotoWidth.Checked, conReg, Nothing)

        ' A blank placeholder height is stored as 0 rather than an empty string.
        If txtLogoPlaceHolder.Text = "" Then
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", 0, conReg, Nothing)
        Else
            mdlGeneral.SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", txtLogoPlaceHolder.Text, conReg, Nothing)
        End If
        mdlGeneral.SaveFormSettings(Me.Name, "SHOW_GRPAH", chkGraph.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "GRAPH_PATTERN", rdbPattern.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "GRAPH_COLOR", rdbColor.Checked, conReg, Nothing)

        mdlGeneral.SaveFormSettings(Me.Name, "SHOW_ONLY_GRADE", chkShowOnlyGrade.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "SHOW_ONLY_MARK", chkShowMarkOnly.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "SHOW_ADDRESS", chkAddress.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "REPORT_NAME", txtReportName.Text, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "SHOW_RANK", chkShowRank.Checked, conReg, Nothing)
        mdlGeneral.SaveFormSettings(Me.Name, "SHOW_PERCENTILE_RANK", chkPercentileRank.Checked, conReg, Nothing)
        ' The rank scope is stored as one letter: "C" when course-wise rank is chosen, otherwise
        ' "D".
        If rdbCourseWiseRank.Checked Then
            mdlGeneral.SaveFormSettings(Me.Name, "RANK_TYPE", "C", conReg, Nothing)
        Else
            mdlGeneral.SaveFormSettings(Me.Name, "RANK_TYPE", "D", conReg, Nothing)
        End If

        saveGraphSavedAndDefaultValues()

        ' The logo geometry goes under the case-specific keys chosen from the current
        ' assessmentCount and options, not under one shared key.
        saveSchoolLogoSavedAndDefaultValues()

        saveStudentPhotoSavedAndDefaultValues()

        ' The trackbar position is saved last, after the graph, logo and photo helpers.
        mdlGeneral.SaveFormSettings(Me.Name, "TRACKBAR_VAL", trackBar.Value, conReg, Nothing)

    End Sub



End Class
