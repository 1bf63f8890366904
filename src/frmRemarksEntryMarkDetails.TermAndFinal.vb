Partial Public Class frmRemarksEntryMarkDetails
    Inherits Form

    Friend WithEvents cboTerm As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' When this flag is set, FillTermcbo preselects the first term constant instead of the term
    ''' with the highest TermOrder.
    ''' </summary>
    Dim confirmCourse9Or10 As Boolean

    Dim Term As String
    ''' <summary>
    ''' This holds the number of promotional (ConsiderPromotion='Y') subject rows that
    ''' getSubjectsFinal found for the selected term.
    ''' </summary>
    Dim PromotionalSubjectCount As Integer
    ''' <summary>
    ''' These are the grade bands (MinPercentage, MaxPercentage, GradeName) that getGradeTerm
    ''' searches. If no grade type is found for the term, this stays a new DataTable with no
    ''' columns.
    ''' </summary>
    Dim dtGradeDetails_Scholastic As DataTable
    ''' <summary>
    ''' These rows link the term's trials in part 1 of the course to a GradeTypeId. Only the first
    ''' row's GradeTypeId is used.
    ''' </summary>
    Dim dtGradeType_Scholastic As DataTable
    ''' <summary>
    ''' Each row pairs an AssessmentId with a subject that counts for promotion. FillGridTerm
    ''' filters it by SubjectId and AssessmentId to decide which mark cells to fill.
    ''' </summary>
    Dim dtSubjectaAndAssessments As DataTable
    Dim dtSubjects As DataTable
    ''' <summary>
    ''' These are the subjects with ConsiderPromotion='N' for the selected term, shown in the grid's
    ''' separate additional-subject section.
    ''' </summary>
    Dim dtSubjectAdditional As DataTable
    ''' <summary>
    ''' This holds every subject of the selected term, carrying its TermId, with promotional
    ''' subjects sorted ahead of the others.
    ''' </summary>
    Dim dtAllSubjects As DataTable
    ''' <summary>
    ''' Loads the distinct assessment and subject pairs in part 1 of the course that count for
    ''' promotion, whatever the term.
    ''' </summary>
    Private Sub getSubjectsAndAssessmentsTerm()
        dtSubjectaAndAssessments = New DataTable
        StrQry = " SELECT DISTINCT AssessmentId,USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ConsiderPromotion FROM ((USACourseSubjectAssessment                 
                     INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                     INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                     INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId
                     WHERE CourseId=" & CourseId & " AND PartId=" & gcnstPart1Id & " AND ConsiderPromotion='Y'"
        dtSubjectaAndAssessments = getDataTable(StrQry, conSchool)
    End Sub
    ''' <summary>
    ''' Maps a percentage to a grade name. The grade bands are reloaded on every call, so the
    ''' current TermId decides which grade type is used. Both band bounds are inclusive. For
    ''' example, with a band of MinPercentage 75 and MaxPercentage 89, a rounded value of 82 returns
    ''' that band's GradeName.
    ''' </summary>
    Private Function getGradeTerm(ByVal percentage As Decimal) As String
        Dim Percent As Decimal
        Percent = ourRound(percentage)
        getGradeTypeCholastic()
        ' A table without columns means getGradeTypeCholastic found no grade type, so the method
        ' returns an empty grade instead of running a filter on columns that don't exist.
        If dtGradeDetails_Scholastic.Columns.Count = 0 Then Return ""
        Return dtGradeDetails_Scholastic.Select("MinPercentage<=" & Percent & " AND MaxPercentage>=" & Percent)(0)("GradeName")
    End Function
    ''' <summary>
    ''' Finds the grade type used by part 1 of the course for the current TermId, then loads that
    ''' type's bands into dtGradeDetails_Scholastic. The query depends on TermId and CourseId being
    ''' set before the call.
    ''' </summary>
    Private Sub getGradeTypeCholastic()
        ' The table is reset first, so a term without a grade type never keeps the bands of an
        ' earlier call.
        dtGradeDetails_Scholastic = New DataTable
        StrQry = " Select DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId,  USACoursePart.PartId, USACourseSubjectTrial.TrialId  FROM ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId)  INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId =  USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACourseSubjectTrial.TermId)=" & TermId & ") And ((USACoursePart.CourseId)=" & CourseId & ") And ((USACoursePart.PartId)=" & gcnstPart1Id & "));"
        dtGradeType_Scholastic = getDataTable(StrQry, conSchool)
        ' The bands query runs only when a grade type was found. Otherwise the column-less table
        ' from above is left in place.
        If dtGradeType_Scholastic.Rows.Count > 0 Then
            StrQry = "Select USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Scholastic.Rows(0)("GradeTypeId")
            dtGradeDetails_Scholastic = getDataTable(StrQry, conSchool)
        End If
    End Sub
    ''' <summary>
    ''' Returns the grade bands of the course's part 1 grade type, with GradeId, and with no filter
    ''' on term. FillGridTerm uses it to find the lowest band through MIN(MinPercentage).
    ''' </summary>
    Private Function getGradeT() As DataTable
        Dim dtgrade = New DataTable
        dtgrade = getDataTable("SELECT USAGradeMaster.GradeId,GradeName, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId WHERE USACoursePart.CourseId=" & CourseId & " And USACoursePart.PartId=" & gcnstPart1Id, conSchool)
        Return dtgrade
    End Function
    ''' <summary>
    ''' Fills cboTerm with the course's terms that are limited to the two term constants and have
    ''' trials, then picks a default selection.
    ''' </summary>
    Private Sub FillTermcbo()
        ' The DataSource is cleared before Items.Clear because the items of a bound ComboBox can't
        ' be cleared directly.
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where USACoursePart.CourseId=" & CourseId & " and USATermMaster.TermId in(" & gcnstTerm1Id & "," & gcnstTerm2Id & ")", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        ' The second query returns the same terms ordered by TermOrder descending, so row 0 is the
        ' latest term. For example, if terms with TermOrder 1 and 2 both have trials, the default
        ' becomes the term with order 2.
        StrQry = " Select DISTINCT USATermMaster.TermId,USATermMaster.TermName,USATermMaster.TermOrder from 
                    USACoursePart INNER JOIN (USACourseSubject INNER JOIN 
                    (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN
                    USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId)
                    ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                    ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
                    Where USACoursePart.CourseId=  " & CourseId & "  and USATermMaster.TermId in(" & gcnstTerm1Id & "," & gcnstTerm2Id & ")
                    Group by USATermMaster.TermId,USATermMaster.TermName,USATermMaster.TermOrder
                    order by USATermMaster.TermOrder DESC"
        Dim dttemp As DataTable
        dttemp = New DataTable
        dttemp = getDataTable(StrQry, conSchool)
        ' When the flag is set and any term exists, the first term constant is selected, whatever
        ' the ordering above gives.
        If confirmCourse9Or10 And dttemp.Rows.Count > 0 Then
            cboTerm.SelectedValue = CInt(gcnstTerm1Id)
        ElseIf dttemp.Rows.Count > 0 Then
            cboTerm.SelectedValue = dttemp.Rows(0)("TermId")
        Else
            ' When no term exists, this sentinel is selected. FinalDetails checks for it to show
            ' "Select Term" instead of "Mark Entry not generated".
            cboTerm.SelectedValue = -99999
        End If
    End Sub
    ''' <summary>
    ''' Empties the grid of rows and columns. FillGridTerm depends on this because it indexes each
    ''' subject row by its loop counter, starting at zero.
    ''' </summary>
    Private Sub InitGrid()

        dgvRemarksMarkDetails.Rows.Clear()
        dgvRemarksMarkDetails.Columns.Clear()

    End Sub

    ''' <summary>
    ''' Loads the student marks for the term selected in cboTerm and, when any exist, loads the
    ''' supporting tables and fills the grid. VALID records the outcome for the caller.
    ''' </summary>
    Private Sub FinalDetails()
        Dim str As String = ""
        ' Either way, the filter limits the final-term rows to the TermId currently selected in
        ' cboTerm.
        If confirmCourse9Or10 Then
            str = "AND ((USACourseFinalTerm.TermId) in(" & cboTerm.SelectedValue & "))"
        Else
            str = "AND ((USACourseFinalTerm.TermId) in(" & cboTerm.SelectedValue & "))"
        End If
        ' Every null mark column is returned as an empty string through IIF/ISNULL/CSTR. That is
        ' why the grid code tests Mark = "" as well as DBNull. The grade master is left-joined
        ' four times, so a row with a missing grade id is kept and its grade name is null. The
        ' ORDER BY puts rows in term, student, subject and assessment order, and the grid code
        ' takes the first row of each filter.
        StrQry = "SELECT USACourseFinalOverAll.AdmissionNo, Students.Name, USAAssessmentMaster.AssessmentId, 
                    USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentType, USACourseSubject.CourseSubjectId, 
                    USACourseSubject.SubjectId,  IIF( ISNULL(USACourseFinalAssessment.Mark),"""",cstr(USACourseFinalAssessment.Mark))  AS Mark, USACourseFinalAssessment.MaxMark, USACourseFinalTerm.TermId,
                   IIF( ISNULL(USACourseFinalTerm.InternalMark),"""",cstr(USACourseFinalTerm.InternalMark))  AS InternalMark , USACourseFinalTerm.InternalMaxMark, USACourseFinalTerm.InternalMarkInPer, 
                   IIF( ISNULL(USACourseFinalTerm.TerminalMark),"""",cstr(USACourseFinalTerm.TerminalMark))  AS TerminalMark , USACourseFinalTerm.TerminalMaxMark, USACourseFinalTerm.TerminalMarkInPer, 
                   IIF( ISNULL(USACourseFinalTerm.TermMark),"""",cstr(USACourseFinalTerm.TermMark))  AS TermMark , USACourseFinalTerm.TermMaxMark, USACourseFinalTerm.TermMarkInPer, USACourseFinalAssessment.Attendance, 
                    USAGradeMaster.GradeName AS InternalGrade, USAGradeMaster_1.GradeName AS TerminalGrade, USAGradeMaster_2.GradeName AS TermGrade, 
                    USAGradeMaster_3.GradeName AS PromotionGrade, USACourseSubjectAssessment.ConsiderPromotion,PromotionGradeId,TermGradeId
                    FROM (USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN (((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) 
                    INNER JOIN ((((USACourseFinalTerm LEFT JOIN USAGradeMaster ON USACourseFinalTerm.InternalGradeId = USAGradeMaster.GradeId) 
                    LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USACourseFinalTerm.TerminalGradeId = USAGradeMaster_1.GradeId) 
                    LEFT JOIN USAGradeMaster AS USAGradeMaster_2 ON USACourseFinalTerm.TermGradeId = USAGradeMaster_2.GradeId) 
                    LEFT JOIN USAGradeMaster AS USAGradeMaster_3 ON USACourseFinalTerm.PromotionGradeId = USAGradeMaster_3.GradeId) ON USACourseFinalOverAll.FinalId 
                    = USACourseFinalTerm.FinalId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseFinalAssessment ON USAAssessmentMaster.AssessmentId = 
                    USACourseFinalAssessment.AssessmentId) ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = 
                    USACourseFinalOverAll.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USACourseSubjectAssessment 
                    ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USAAssessmentMaster.AssessmentId = 
                    USACourseSubjectAssessment.AssessmentId)
                    WHERE (((USACourseFinalOverAll.AdmissionNo) In (" & AdmnNo & ")) AND ((USACoursePart.CourseId)=" & CourseId & ") " & str & " 
                    AND ((Students.DivisionId)=" & DivisionId & "))
                    ORDER BY USACourseFinalTerm.TermId,USACourseFinalOverAll.AdmissionNo, USACourseSubject.SubjectId, USAAssessmentMaster.AssessmentId;"
        dtStudentMarkDetails = getDataTable(StrQry, conSchool)
        ' This query is the same as the one above but covers both term constants. It tells apart a
        ' student with no marks at all from one whose marks are missing only for the selected
        ' term.
        Dim str1 As String = "SELECT USACourseFinalOverAll.AdmissionNo, Students.Name, USAAssessmentMaster.AssessmentId, 
                    USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentType, USACourseSubject.CourseSubjectId, 
                    USACourseSubject.SubjectId,  IIF( ISNULL(USACourseFinalAssessment.Mark),"""",cstr(USACourseFinalAssessment.Mark))  AS Mark, USACourseFinalAssessment.MaxMark, USACourseFinalTerm.TermId,
                   IIF( ISNULL(USACourseFinalTerm.InternalMark),"""",cstr(USACourseFinalTerm.InternalMark))  AS InternalMark , USACourseFinalTerm.InternalMaxMark, USACourseFinalTerm.InternalMarkInPer, 
                   IIF( ISNULL(USACourseFinalTerm.TerminalMark),"""",cstr(USACourseFinalTerm.TerminalMark))  AS TerminalMark , USACourseFinalTerm.TerminalMaxMark, USACourseFinalTerm.TerminalMarkInPer, 
                   IIF( ISNULL(USACourseFinalTerm.TermMark),"""",cstr(USACourseFinalTerm.TermMark))  AS TermMark , USACourseFinalTerm.TermMaxMark, USACourseFinalTerm.TermMarkInPer, USACourseFinalAssessment.Attendance, 
                    USAGradeMaster.GradeName AS InternalGrade, USAGradeMaster_1.GradeName AS TerminalGrade, USAGradeMaster_2.GradeName AS TermGrade, 
                    USAGradeMaster_3.GradeName AS PromotionGrade, USACourseSubjectAssessment.ConsiderPromotion,PromotionGradeId,TermGradeId
                    FROM (USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN (((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) 
                    INNER JOIN ((((USACourseFinalTerm LEFT JOIN USAGradeMaster ON USACourseFinalTerm.InternalGradeId = USAGradeMaster.GradeId) 
                    LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USACourseFinalTerm.TerminalGradeId = USAGradeMaster_1.GradeId) 
                    LEFT JOIN USAGradeMaster AS USAGradeMaster_2 ON USACourseFinalTerm.TermGradeId = USAGradeMaster_2.GradeId) 
                    LEFT JOIN USAGradeMaster AS USAGradeMaster_3 ON USACourseFinalTerm.PromotionGradeId = USAGradeMaster_3.GradeId) ON USACourseFinalOverAll.FinalId 
                    = USACourseFinalTerm.FinalId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseFinalAssessment ON USAAssessmentMaster.AssessmentId = 
                    USACourseFinalAssessment.AssessmentId) ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = 
                    USACourseFinalOverAll.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USACourseSubjectAssessment 
                    ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USAAssessmentMaster.AssessmentId = 
                    USACourseSubjectAssessment.AssessmentId)
                    WHERE (((USACourseFinalOverAll.AdmissionNo) In (" & AdmnNo & ")) AND ((USACoursePart.CourseId)=" & CourseId & ") AND ((USACourseFinalTerm.TermId) in(" & gcnstTerm1Id & "," & gcnstTerm2Id & "))  
                    AND ((Students.DivisionId)=" & DivisionId & "))
                    ORDER BY USACourseFinalTerm.TermId,USACourseFinalOverAll.AdmissionNo, USACourseSubject.SubjectId, USAAssessmentMaster.AssessmentId;"
        Dim dttemp1 As DataTable
        dttemp1 = New DataTable
        dttemp1 = getDataTable(str1, conSchool)
        ' Three outcomes follow. With no marks in either term, the result is an error and VALID =
        ' 0. With marks in some term but not the selected one, the result is an error or a prompt.
        ' With marks for the selected term, the grid is filled and VALID = 1.
        If dttemp1.Rows.Count > 0 Then
            If dtStudentMarkDetails.Rows.Count > 0 Then
                ' The four loaders refresh their tables before FillGridFinal runs, so it always
                ' works from data for the current term and student.
                getSubjectsFinal()
                getInternalTerminalAssessmentsFinal()
                getStudOptionSubject()
                getSubjectsAndAssessments()
                FillGridFinal()
                VALID = 1
            Else
                ' Marks exist for another term but not this one, so VALID is still set to 1. Only
                ' the message tells the user nothing was loaded.
                If cboTerm.SelectedValue <> (-99999L) Then
                    uMsgE("Mark Entry not generated")
                    VALID = 1
                    Exit Sub
                ElseIf cboTerm.SelectedValue = (-99999L) Then
                    uMsgE("Select Term")
                    Exit Sub
                End If
            End If
        Else
            ' With no marks in any term, VALID = 0.
            uMsgE("Mark Entry not generated")
            VALID = 0
        End If
    End Sub

    ''' <summary>
    ''' Builds the three subject lists for the selected term: promotional subjects, additional
    ''' subjects, and all subjects together. Inner joins to USACourseFinalSetting and
    ''' USACourseSubjectTrial mean a subject appears only if one of its assessments has a final
    ''' setting and a trial in that term.
    ''' </summary>
    Private Sub getSubjectsFinal()
        ' Promotional subjects are sorted by SlOrder, which sets their order in the grid.
        StrQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & CourseId & " AND PartId=" & gcnstPart1Id & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND ConsiderPromotion='Y' " &
                     " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                     " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " &
                     " ORDER BY USACourseSubject.SlOrder;"
        dtSubjects = getDataTable(StrQry, conSchool)
        ' The count comes from rows whose ConsiderPromotion is 'Y'. For example, 5 promotional
        ' subject rows give PromotionalSubjectCount 5.
        Dim promotionalSubjects() As DataRow = dtSubjects.Select("ConsiderPromotion='Y'")

        PromotionalSubjectCount = promotionalSubjects.Length

        ' Both forms restrict the trials to the single selected TermId. The IN form would also
        ' accept a comma-separated list of terms.
        Dim str As String = ""
        If confirmCourse9Or10 Then
            str = " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & ""
        Else
            str = " AND USACourseSubjectTrial.TermId in (" & cboTerm.SelectedValue & ")"
        End If
        ' This query has the same shape as the promotional one but keeps ConsiderPromotion='N',
        ' giving the additional subjects.
        StrQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder 
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & CourseId & " AND PartId=" & gcnstPart1Id & " " & str & " AND ConsiderPromotion='N' " &
                     " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                     " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " &
                     " ORDER BY USACourseSubject.SlOrder;"

        dtSubjectAdditional = getDataTable(StrQry, conSchool)
        ' TermId is included in the select and the grouping, so a subject can appear once for each
        ' term it has trials in. Sorting by ConsiderPromotion DESC puts the 'Y' subjects before
        ' the 'N' ones, each group in SlOrder.
        StrQry = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName,ConsiderPromotion,USACourseSubject.SlOrder ,USACourseSubjectTrial.TermId
                    FROM ((((USACourseSubjectTrial
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)
                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)
                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId
                    WHERE CourseId=" & CourseId & " AND PartId=" & gcnstPart1Id & "  " & str & "  GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " &
                     " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder,USACourseSubjectTrial.TermId " &
                     " ORDER BY ConsiderPromotion DESC,USACourseSubject.SlOrder;"
        dtAllSubjects = getDataTable(StrQry, conSchool)
    End Sub

End Class
