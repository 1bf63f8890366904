' Reads a course's promotion method and sets the pass-rule checkbox and radio buttons to match. It
' loads ranked students with their assessment totals and turns one student's total into a
' percentile. It also sets Excel page layout and fills, restores or saves the logo and graph
' placement values. getRank fills dtRank and studentCount, and getPercentileRank reads both, so
' getRank must run first. Layout values are grouped into four cases by the co-scholastic and
' only-grade checkboxes, and split again by the pass-rule controls that setPromotionSetting sets,
' so running it first changes which saved keys are used.
Imports Microsoft.Office.Interop
Imports eSSOnline

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the course has a promotion row and False when it has none; on False
    ''' nothing on the form changes. Only the first row is read. When the stored id matches none of
    ''' the three enum values, only promotionMethodId is updated and the function still returns
    ''' True, leaving the text, flag and controls as they were.
    ''' </summary>
    Private Function setPromotionSetting() As Boolean

        Dim dt As New DataTable
        dt = getDataTable("SELECT PromotionMethod FROM USACoursePromotionSetting WHERE CourseId=" & cboCourse.SelectedValue, conSchool)
        If dt.Rows.Count > 0 Then
            promotionMethodId = dt.Rows(0)("PromotionMethod")
            ' Val turns the enum member into its number so it can be compared with the stored id.
            If promotionMethodId = Val(genumPromotionMethod.proMtOverAll) Then
                promotionMethod = "OverAll"
                subjectWisePromotionMethod = False
                ' Overall promotion clears the separate-pass box and every radio button in the
                ' active set, so no subject-wise pass rule is selected.
                chkSeperatePass.Checked = False
                ' newTabulation decides which radio group is used; the other group is left
                ' untouched.
                If newTabulation = True Then
                    rdbPPTandMAorPForSE.Checked = False
                    rdbPPTorMAorPForSE.Checked = False
                Else
                    rdbPtOrNbOrSe.Checked = False
                    rdbPtAndNbAndSe.Checked = False
                    rdbPtAndNbOrSe.Checked = False
                End If

            ElseIf promotionMethodId = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                promotionMethod = "Internal+Terminal"
                subjectWisePromotionMethod = True
                chkSeperatePass.Checked = True
                If newTabulation = True Then
                    rdbPPTandMAorPForSE.Checked = False
                    rdbPPTorMAorPForSE.Checked = True
                Else
                    rdbPtOrNbOrSe.Checked = True
                    rdbPtAndNbAndSe.Checked = False
                    rdbPtAndNbOrSe.Checked = False
                End If

            ElseIf promotionMethodId = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                promotionMethod = "Internal/Terminal"
                subjectWisePromotionMethod = True
                chkSeperatePass.Checked = True
                If newTabulation = True Then
                    rdbPPTandMAorPForSE.Checked = True
                    rdbPPTorMAorPForSE.Checked = False
                Else
                    rdbPtOrNbOrSe.Checked = False
                    rdbPtAndNbAndSe.Checked = False
                    rdbPtAndNbOrSe.Checked = True
                End If
            End If
            ' The function's result is set by assigning to its name rather than with Return.
            setPromotionSetting = True
        Else
            setPromotionSetting = False
        End If

    End Function

    ''' <summary>
    ''' dtRank holds every ranked student for the selected course, term and assessment, whichever
    ''' rank mode is chosen. Only studentCount narrows to the selected division when division-wise
    ''' ranking is chosen. That count is what getPercentileRank divides by. TotalMark, which
    ''' getPercentileRank compares, is the student's total of this periodic assessment over the
    ''' promoted subjects, as the rank generation ranks by.
    ''' </summary>
    Private Sub getRank()
        Dim dt As New DataTable
        Dim strSql As String
        strSql = "SELECT USAPeriodicRankList.CourseId, USAPeriodicRankList.AdmissionNo, USAPeriodicRankList.TermId, USAPeriodicRankList.DivisionRank, USAPeriodicRankList.CourseRank, USAPeriodicRankList.DivisionPercRank, USAPeriodicRankList.CoursePercRank, Students.DivisionID,
                  (SELECT Sum(USAPeriodicAssessmentFinalMark.TotalMark) FROM USAPeriodicAssessmentFinal INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId
                   WHERE USAPeriodicAssessmentFinalMark.AdmissionNo = USAPeriodicRankList.AdmissionNo AND USAPeriodicAssessmentFinal.TermId = USAPeriodicRankList.TermId AND USAPeriodicAssessmentFinal.PeriodicAssessmentId = USAPeriodicRankList.PeriodicAssessmentId
                   AND USAPeriodicAssessmentFinal.CourseSubjectId In (SELECT CourseSubjectId FROM USACourseSubjectAssessment WHERE ConsiderPromotion='Y')) AS TotalMark
                  FROM USAPeriodicRankList INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                  WHERE (((USAPeriodicRankList.CourseId)=" & cboCourse.SelectedValue & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ")) and PeriodicAssessmentId=" & cboPeriodicalAssessment.SelectedValue & ";"
        ' dtRank is replaced on each call, so values read from it before a selection change no
        ' longer apply afterwards.
        dtRank = getDataTable(strSql, conSchool)
        ' Course-wise mode counts every row. Division mode counts only rows matching the selected
        ' division, for example 12 of 40 rows, giving studentCount = 12.
        If rdbCourseWiseRank.Checked = True Then
            studentCount = dtRank.Rows.Count
        Else
            Dim drwArr() As DataRow = dtRank.Select("DivisionId=" & cboDivision.SelectedValue)
            studentCount = drwArr.Length
        End If
    End Sub

    ''' <summary>
    ''' Returns the grade bands for the course's part, joined through the part's grade type, with
    ''' each band's minimum and maximum percentage. The query has no ORDER BY, so row order is
    ''' whatever the database returns. A new table is built on every call.
    ''' </summary>
    Private Function getGradeSubjectWise() As DataTable
        Dim dt As New DataTable
        Dim strSql As String = "SELECT USAGradeMaster.GradeId,GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id
        dt = getDataTable(strSql, conSchool)
        Return dt
    End Function

    ''' <summary>
    ''' No return type is declared, so the result is returned as Object. The student must be present
    ''' in dtRank, because the first matching row is read without a check.
    ''' </summary>
    Private Function getPercentileRank(ADMISSION As Integer, studentsCount As Integer)
        Dim drwArr() As DataRow = dtRank.Select("AdmissionNo=" & ADMISSION)
        'return code by counting no.of students who scored less marks than current student
        Dim strFilter As String = "TotalMark < " & drwArr(0)("TotalMark")
        ' In division mode only lower scorers from the same division are counted, so studentsCount
        ' should be the division count that getRank stores in studentCount. Example: 30 lower of
        ' 40 gives 30 / 40 * 100 = 75.
        If rdbCourseWiseRank.Checked = False Then strFilter &= " AND DivisionId=" & cboDivision.SelectedValue
        Return getTwoDecimals((dtRank.Select(strFilter).Count / studentsCount) * 100)
    End Function

    ''' <summary>
    ''' Applies fixed margins, A4 paper, centring and no gridlines to one worksheet. Excel reads
    ''' these margin values in points. Zoom takes the trackbar value as a percentage.
    ''' </summary>
    Private Sub pageSetUpSection(ByVal shXL As Excel.Worksheet)
        Dim shpageSetup As Excel.PageSetup
        shpageSetup = shXL.PageSetup
        shpageSetup.RightMargin = 0
        shpageSetup.LeftMargin = 0.5
        shpageSetup.TopMargin = 0.25
        shpageSetup.BottomMargin = 0.25
        shpageSetup.CenterHorizontally = True
        shpageSetup.CenterVertically = True
        shpageSetup.PaperSize = Excel.XlPaperSize.xlPaperA4
        shpageSetup.PrintGridlines = False
        shpageSetup.Zoom = trackBar.Value
    End Sub

    ''' <summary>
    ''' Puts built-in defaults into the layout text boxes without reading saved settings. Numbers
    ''' assigned to Text are converted with the current culture, so a value such as 2.5 may appear
    ''' with a comma as the decimal separator.
    ''' </summary>
    Private Sub loadDefaultValues()
        txtCbseLogoTop.Text = 0
        txtCbseLogoLeft.Text = 0
        txtCbseLogoHeight.Text = 2.5
        txtCbseLogoWidth.Text = 2.2

        txtPhotoTop.Text = 0
        txtPhotoLeft.Text = 1.2
        txtPhotoHeight.Text = 3.5
        txtPhotoWidth.Text = 2.5

        txtLogoTop.Text = 0
        txtLogoLeft.Text = 2.2
        txtLogoHeight.Text = 2.5

        ' Graph height defaults to 7.15 here. getGraphSavedAndDefaultValues falls back to 7.15
        ' only in case 2 and to 7.2 in the other three cases.
        txtGraphLeft.Text = 6.5
        txtGraphHeight.Text = 7.15

        ' Logo and graph widths depend on two things: which of the four checkbox cases applies,
        ' and whether the pass rule is "separate pass off or Pt-or-Nb-or-Se" (sub-case A) or
        ' anything else (sub-case B). These widths match the fallbacks in the get methods.
        If chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = False Then
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                txtLogoWidth.Text = 15.05
                txtGraphWidth.Text = 11.15
            Else
                txtLogoWidth.Text = 15.2
                txtGraphWidth.Text = 11.3
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = False Then
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                txtLogoWidth.Text = 15.05
                txtGraphWidth.Text = 11.15
            Else
                txtLogoWidth.Text = 15.15
                txtGraphWidth.Text = 11.29
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = True Then
            ' Only in the only-grade case does Pt-and-Nb-and-Se also count as sub-case A.
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Or rdbPtAndNbAndSe.Checked = True Then
                txtLogoWidth.Text = 15.09
                txtGraphWidth.Text = 11.19
            Else
                txtLogoWidth.Text = 14.8
                txtGraphWidth.Text = 11
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = True Then
            txtLogoWidth.Text = 15.09
            txtGraphWidth.Text = 11.19
        End If

        ' The placeholder and photo size are set the same way in every case.
        txtLogoPlaceHolder.Text = 2
        txtPhotoHeightWidth.Text = 2.6
    End Sub

    ''' <summary>
    ''' Restores logo placement saved for this form under keys for the current case. Any value that
    ''' comes back blank or whitespace is replaced by the same default loadDefaultValues uses. All
    ''' three values are read first and the blanks filled afterwards. Width has separate A and B
    ''' keys, so a width saved under one pass-rule choice is not seen under the other.
    ''' </summary>
    Private Sub getSchoolLogoSavedAndDefaultValues()
        If chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = False Then
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE1", conReg)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE1", conReg)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE1", conReg)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then txtLogoTop.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then txtLogoLeft.Text = 2.2
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then txtLogoHeight.Text = 2.5
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE1A", conReg)
                If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 15.05
            Else
                txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE1B", conReg)
                If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 15.2
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = False Then
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE2", conReg)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE2", conReg)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE2", conReg)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then txtLogoTop.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then txtLogoLeft.Text = 2.2
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then txtLogoHeight.Text = 2.5
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE2A", conReg)
                If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 15.05
            Else
                txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE2B", conReg)
                If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 15.15
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = True Then
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE3", conReg)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE3", conReg)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE3", conReg)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then txtLogoTop.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then txtLogoLeft.Text = 2.2
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then txtLogoHeight.Text = 2.5
            ' The sub-case test here must stay the same as in loadDefaultValues and
            ' saveSchoolLogoSavedAndDefaultValues, or values will be saved under one key and read
            ' from another.
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Or rdbPtAndNbAndSe.Checked = True Then
                txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE3A", conReg)
                If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 15.09
            Else
                txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE3B", conReg)
                If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 14.8
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = True Then
            ' In case 4 width has a single key, read together with the other three values.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE4", conReg)
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE4", conReg)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE4", conReg)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE4", conReg)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then txtLogoTop.Text = 0
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then txtLogoLeft.Text = 2.2
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then txtLogoHeight.Text = 2.5
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then txtLogoWidth.Text = 15.09
        End If
    End Sub
    ''' <summary>
    ''' Does for the graph what the logo method does for the logo: it reads the left, height and
    ''' width saved for the current case and replaces each blank with a fallback. Only position and
    ''' size are handled; the graph has no top value here.
    ''' </summary>
    Private Sub getGraphSavedAndDefaultValues()
        If chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = False Then
            txtGraphLeft.Text = getFormSettings(Me.Name, "GRAPH_LEFT_CASE1", conReg)
            txtGraphHeight.Text = getFormSettings(Me.Name, "GRAPH_HEIGHT_CASE1", conReg)
            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then txtGraphLeft.Text = 6.5
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then txtGraphHeight.Text = 7.2
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                txtGraphWidth.Text = getFormSettings(Me.Name, "GRAPH_WIDTH_CASE1A", conReg)
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then txtGraphWidth.Text = 11.15
            Else
                txtGraphWidth.Text = getFormSettings(Me.Name, "GRAPH_WIDTH_CASE1B", conReg)
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then txtGraphWidth.Text = 11.3
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = False Then
            txtGraphLeft.Text = getFormSettings(Me.Name, "GRAPH_LEFT_CASE2", conReg)
            txtGraphHeight.Text = getFormSettings(Me.Name, "GRAPH_HEIGHT_CASE2", conReg)
            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then txtGraphLeft.Text = 6.5
            ' Case 2 is the only case whose height fallback, 7.15, matches loadDefaultValues.
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then txtGraphHeight.Text = 7.15
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                txtGraphWidth.Text = getFormSettings(Me.Name, "GRAPH_WIDTH_CASE2A", conReg)
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then txtGraphWidth.Text = 11.15
            Else
                txtGraphWidth.Text = getFormSettings(Me.Name, "GRAPH_WIDTH_CASE2B", conReg)
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then txtGraphWidth.Text = 11.29
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = True Then
            txtGraphLeft.Text = getFormSettings(Me.Name, "GRAPH_LEFT_CASE3", conReg)
            txtGraphHeight.Text = getFormSettings(Me.Name, "GRAPH_HEIGHT_CASE3", conReg)
            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then txtGraphLeft.Text = 6.5
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then txtGraphHeight.Text = 7.2
            ' As with the logo, the only-grade case also puts Pt-and-Nb-and-Se in sub-case A for
            ' the width key.
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Or rdbPtAndNbAndSe.Checked = True Then
                txtGraphWidth.Text = getFormSettings(Me.Name, "GRAPH_WIDTH_CASE3A", conReg)
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then txtGraphWidth.Text = 11.19
            Else
                txtGraphWidth.Text = getFormSettings(Me.Name, "GRAPH_WIDTH_CASE3B", conReg)
                If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then txtGraphWidth.Text = 11
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = True Then
            txtGraphLeft.Text = getFormSettings(Me.Name, "GRAPH_LEFT_CASE4", conReg)
            txtGraphHeight.Text = getFormSettings(Me.Name, "GRAPH_HEIGHT_CASE4", conReg)
            txtGraphWidth.Text = getFormSettings(Me.Name, "GRAPH_WIDTH_CASE4", conReg)
            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then txtGraphLeft.Text = 6.5
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then txtGraphHeight.Text = 7.2
            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then txtGraphWidth.Text = 11.19
        End If
    End Sub
    ''' <summary>
    ''' Writes the current logo text boxes back under the same case keys that
    ''' getSchoolLogoSavedAndDefaultValues reads. The text is stored as typed, without parsing, so a
    ''' non-numeric entry is what will be restored later. The checkboxes and radio buttons must be
    ''' in the same state as when the values were loaded, or the values land under a different case
    ''' key.
    ''' </summary>
    Private Sub saveSchoolLogoSavedAndDefaultValues()
        If chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = False Then
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE1", txtLogoHeight.Text, conReg)
            SaveFormSettings(Me.Name, "LOGO_LEFT_CASE1", txtLogoLeft.Text, conReg)
            SaveFormSettings(Me.Name, "LOGO_TOP_CASE1", txtLogoTop.Text, conReg)
            ' The width key is chosen by the same A/B test as on load: separate pass off or
            ' Pt-or-Nb-or-Se picks A.
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE1A", txtLogoWidth.Text, conReg)
            Else
                SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE1B", txtLogoWidth.Text, conReg)
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = False Then
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE2", txtLogoHeight.Text, conReg)
            SaveFormSettings(Me.Name, "LOGO_LEFT_CASE2", txtLogoLeft.Text, conReg)
            SaveFormSettings(Me.Name, "LOGO_TOP_CASE2", txtLogoTop.Text, conReg)
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE2A", txtLogoWidth.Text, conReg)
            Else
                SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE2B", txtLogoWidth.Text, conReg)
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = True Then
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE3", txtLogoHeight.Text, conReg)
            SaveFormSettings(Me.Name, "LOGO_LEFT_CASE3", txtLogoLeft.Text, conReg)
            SaveFormSettings(Me.Name, "LOGO_TOP_CASE3", txtLogoTop.Text, conReg)
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Or rdbPtAndNbAndSe.Checked = True Then
                SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE3A", txtLogoWidth.Text, conReg)
            Else
                SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE3B", txtLogoWidth.Text, conReg)
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = True Then
            ' In case 4 all four values, width included, are saved under single keys.
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_CASE4", txtLogoHeight.Text, conReg)
            SaveFormSettings(Me.Name, "LOGO_WIDTH_CASE4", txtLogoWidth.Text, conReg)
            SaveFormSettings(Me.Name, "LOGO_LEFT_CASE4", txtLogoLeft.Text, conReg)
            SaveFormSettings(Me.Name, "LOGO_TOP_CASE4", txtLogoTop.Text, conReg)
        End If
    End Sub

End Class
