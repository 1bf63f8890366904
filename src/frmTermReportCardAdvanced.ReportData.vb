' Builds the Excel term report card's cell formatting and page layout, and loads the report data
' from the school database into form-level fields. setCellValues formats and fills one worksheet
' range at a time, and pageSetUpSection fixes the printed page from the landscape checkbox and
' zoom trackbar. getData runs the loaders in a fixed sequence, and getSubjects stores its results
' in shared fields such as dtSubjects and the subject counts. Every query is built by
' concatenating cboCourse.SelectedValue and cboTerm.Tag, which holds a comma-separated list of
' term ids used inside SQL IN (...). setPromotionSetting and newTabulationUsedCourses set
' form-wide flags that are read outside these methods.
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form

    'not a global -----------

    Private Sub setCellValues(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet, _
                          ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, _
                          ByVal fontSize As Integer, ByVal HAlign As Boolean, ByVal val As String, _
                          ByVal wrap As Boolean, ByVal rgbColors As String, Optional ByVal italics As Boolean = False)

        Dim rng As Microsoft.Office.Interop.Excel.Range

        ' The two string arguments are cell addresses for the range corners, not numbers, so "A1"
        ' and "D1" select A1:D1, and a merge turns that whole rectangle into one cell.
        rng = xlsheet.Range(rowNum, colNum)

        If merge = True Then
            rng.Merge()
        End If

        If bold = True Then
            rng.Font.Bold = True
        End If

        If italics = True Then
            rng.Font.Italic = True
        End If

        ' Font size is applied on every call, unlike bold, italic and wrap, which are only
        ' switched on and never cleared here.
        rng.Font.Size = fontSize

        ' HAlign is a flag rather than an alignment value: True centres the text and False
        ' left-aligns it, while vertical alignment is always centred.
        If HAlign = True Then
            rng.HorizontalAlignment = XlHAlign.xlHAlignCenter
        Else
            rng.HorizontalAlignment = XlHAlign.xlHAlignLeft
        End If

        rng.VerticalAlignment = XlVAlign.xlVAlignCenter
        ' The merge happens before this write, so the value lands in the single merged cell
        ' instead of being written to each cell of the range.
        rng.Value = val

        If wrap = True Then
            rng.WrapText = True
        End If

        ' rgbColors is expected as "R,G,B", so "255,255,0" splits into three strings that RGB
        ' converts to numbers for the fill. An empty string leaves the fill untouched, and fewer
        ' than three parts fails on the index.
        If rgbColors <> "" Then
            Dim rgbArr() As String

            rgbArr = Split(rgbColors, ",")
            rng.Interior.Color = RGB(rgbArr(0), rgbArr(1), rgbArr(2))

        End If

        ' Drops this method's reference to the COM range object once formatting is done.
        rng = Nothing

    End Sub 'setCellValues

    Private Sub pageSetUpSection(ByVal shXL As Microsoft.Office.Interop.Excel.Worksheet)
        ' Both branches set the same margins, A4 paper, centring, zoom and one-page fit. They
        ' differ only in Orientation, which follows chkLandScape.
        If chkLandScape.Checked = True Then

            With shXL.PageSetup
                .RightMargin = 0
                .LeftMargin = 0
                .TopMargin = 0
                .BottomMargin = 0
                .CenterHorizontally = True
                .CenterVertically = True
                .PaperSize = XlPaperSize.xlPaperA4
                .Orientation = XlPageOrientation.xlLandscape
                .PrintGridlines = False
                ' Zoom takes the current trackbar position, so the printed scale follows the
                ' slider at the moment the sheet is built.
                .Zoom = trackBar.Value
                .FitToPagesWide = 1
                .FitToPagesTall = 1

            End With
        Else
            With shXL.PageSetup
                .RightMargin = 0
                .LeftMargin = 0
                .TopMargin = 0
                .BottomMargin = 0
                .CenterHorizontally = True
                .CenterVertically = True
                .PaperSize = XlPaperSize.xlPaperA4
                .Orientation = XlPageOrientation.xlPortrait
                .PrintGridlines = False
                .Zoom = trackBar.Value
                .FitToPagesWide = 1
                .FitToPagesTall = 1

            End With
        End If

    End Sub

    Private Sub newTabulationUsedCourses()
        ' The lookup runs only when the academic year is at or after the threshold. Otherwise
        ' newTabulation keeps whatever value it already had.
        If gAcademicYearDesc >= gls2019TabulationMethd Then
            strQry = "SELECT 1 FROM USATabulationMethod WHERE CourseId=" & cboCourse.SelectedValue

            cmd = New OleDb.OleDbCommand(strQry, conSchool)

            ' SELECT 1 yields Nothing when the course has no row in USATabulationMethod, so
            ' newTabulation is True only if such a row exists.
            Dim status As Object = cmd.ExecuteScalar()

            If Not status Is Nothing Then
                newTabulation = True
            Else
                newTabulation = False
            End If
        End If
    End Sub


    Private Function setPromotionSetting() As Boolean
        Dim dt As New System.Data.DataTable
        dt = getDataTable("SELECT PromotionMethod FROM USACoursePromotionSetting WHERE CourseId=" & cboCourse.SelectedValue, conSchool)

        If dt.Rows.Count > 0 Then
            ' promotionMethod first receives the stored numeric code and is then overwritten with
            ' a display label. A code matching none of the three enum values keeps its raw value
            ' and leaves subjectWisePromotionMethod unchanged.
            promotionMethod = dt.Rows(0)("PromotionMethod")
            If promotionMethod = Val(genumPromotionMethod.proMtOverAll) Then
                promotionMethod = "OverAll"
                subjectWisePromotionMethod = False
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                promotionMethod = "Internal+Terminal"
                subjectWisePromotionMethod = True
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                promotionMethod = "Internal/Terminal"
                subjectWisePromotionMethod = True

                ' For the Internal/Terminal method the show-only-grade option is forced off and
                ' locked, and nothing in this method re-enables it for other methods.
                chkShowOnlyGrade.Checked = False
                chkShowOnlyGrade.Enabled = False

            End If
            ' True means the course has a promotion setting row, even if its code matched none of
            ' the branches. False means no row exists and nothing was changed.
            Return True
        Else
            Return False

        End If

    End Function

    Private Sub getData()


        getScholastic_TermId()
        getRemarks_TermId()
        getGraph_TermId()
        getAttendance_TermId()

        ' termArray keeps the raw term ids from cboTerm.Tag for index-based use elsewhere.
        termArray = Split(cboTerm.Tag, ",")

        Dim termIds As String() = (If(cboTerm.Tag IsNot Nothing, cboTerm.Tag.ToString(), "")).Split(","c)
        ' Each id is prefixed for display, so a Tag of "1,3" gives "Term-1, Term-3". A missing Tag
        ' splits into one empty entry and yields "Term-".
        termString = String.Join(", ", termIds.Select(Function(value) String.Format("Term-{0}", value)))

        getSubjects()
        getInternalTerminalAssessments()
        getStudentDetails()
        getStudOptionSubject()
        getStudMarkDetails()

        getGradeTypeCholastic()
        getGradeType_Co_scholastic()

        getRemarks()
        getRemarksFromGrade()

        getGraphValues()

        getRank()
        getSubjectsAndAssessments()

        getStudentAttendance()
        getInternalFullName()
        getAssWiseMaxMark()

    End Sub


    Private Sub getSubjects()

        ' Joins run from subject through assessment, trial and final setting, and are limited to
        ' Part 1 report-card subjects with a trial in any selected term. GROUP BY collapses the
        ' many trial and assessment rows into one row per course subject, ordered by SlOrder.
        strQry = "SELECT USACourseSubject.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectAssessment.ConsiderPromotion, USACourseSubject.SlOrder
                FROM (USACoursePart 
                INNER JOIN (USASubjectMaster 
                INNER JOIN ((USACourseSubject 
                INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId 
                WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND ReportCardSubject='Y' AND ((USACourseSubjectTrial.TermId) IN(" & cboTerm.Tag & ")) AND ConsiderPromotion='Y'" & " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " & " USACourseSubjectAssessment.ConsiderPromotion, USACourseSubject.CoursePartId, USACourseSubject.SubjectId,USACourseSubject.SlOrder " & " ORDER BY USACourseSubject.SlOrder;"

        dtSubjects = getDataTable(strQry, conSchool)

        Dim rows() As DataRow
        ' Both counts come from dtSubjects, which the query above has already restricted to
        ' ConsiderPromotion='Y'.
        rows = dtSubjects.Select("ConsiderPromotion='Y'")
        promotionalSubjectCount = rows.Length

        rows = dtSubjects.Select("ConsiderPromotion='N'")
        NotPromotionalSubjectCount = rows.Length

        ' Same selection with ConsiderPromotion='N', giving the additional subjects that are kept
        ' apart from the promotional ones in dtSubjectAdditional.
        strQry = "SELECT USACourseSubject.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectAssessment.ConsiderPromotion, USACourseSubject.SlOrder
                    FROM USASubjectMaster 
                    INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId 
                    WHERE courseId = " & cboCourse.SelectedValue & " And PartId = " & gcnstPart1Id & " And ReportCardSubject ='Y' AND USACourseSubjectTrial.TermId IN(" & cboTerm.Tag & ") AND ConsiderPromotion='N'" & " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " & " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " & " ORDER BY USACourseSubject.SlOrder;"

        dtSubjectAdditional = getDataTable(strQry, conSchool)


        ' SubjectStatus is added only when additional subjects exist, so any code reading that
        ' column must allow for it being absent when the table is empty.
        If dtSubjectAdditional.Rows.Count > 0 Then
            dtSubjectAdditional.Columns.Add("SubjectStatus", GetType(String))
        End If


    End Sub

    Private Sub getSubjectTermWise()

        ' Grouping also by TermId gives one row per subject per selected term, so a subject with
        ' trials in terms 1 and 2 appears twice, ordered by SlOrder.
        strQry = "SELECT USACourseSubject.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, 
                    USACourseSubjectAssessment.ConsiderPromotion, USACourseSubject.SlOrder, USACourseSubjectTrial.TermId
                    FROM ((((( USACourseSubjectTrial 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId = USACourseSubjectAssessment.CourseSubjectAssessmentId )
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId = USACourseSubject.CourseSubjectId )
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId )
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId = USACoursePart.CoursePartId )
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId )
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & "  AND USACourseSubject.ReportCardSubject = 'Y' AND USACourseSubjectTrial.TermId IN (" & cboTerm.Tag & ") AND
                    USACourseSubjectAssessment.ConsiderPromotion = 'Y'
                    GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectAssessment.ConsiderPromotion, 
                    USACourseSubject.CoursePartId, USACourseSubject.SubjectId, USACourseSubject.SlOrder, USACourseSubjectTrial.TermId
                    ORDER BY USACourseSubject.SlOrder"

        dtSubjectTermWise = getDataTable(strQry, conSchool)

    End Sub

    Private Sub getSubjectAssessmentTermwise()

        ' Adding AssessmentId to the grouping splits each subject-term row further, giving one row
        ' per subject, term and assessment.
        strQry = "SELECT USACourseSubject.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, 
                    USACourseSubjectAssessment.ConsiderPromotion, USACourseSubject.SlOrder, USACourseSubjectTrial.TermId,USACourseSubjectAssessment.AssessmentId
                    FROM ((((( USACourseSubjectTrial 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId = USACourseSubjectAssessment.CourseSubjectAssessmentId )
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId = USACourseSubject.CourseSubjectId )
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId )
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId = USACoursePart.CoursePartId )
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId )
                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & "  AND USACourseSubject.ReportCardSubject = 'Y' AND USACourseSubjectTrial.TermId IN (" & cboTerm.Tag & ") AND
                    USACourseSubjectAssessment.ConsiderPromotion = 'Y'
                    GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubjectAssessment.ConsiderPromotion, 
                    USACourseSubject.CoursePartId, USACourseSubject.SubjectId, USACourseSubject.SlOrder, USACourseSubjectTrial.TermId,USACourseSubjectAssessment.AssessmentId
                    ORDER BY USACourseSubject.SlOrder"

        dtSubjectAssessmentTermWise = getDataTable(strQry, conSchool)

    End Sub

End Class
