' Removes previously generated rank lists and loads the lookup data that rank generation reads,
' all scoped by the course, term, division and assessment chosen on the form.
' deletePeriodicGeneration and deleteTrialGeneration find the admission numbers already ranked for
' the selection and pass them to deleteRankGeneration, which deletes detail rows and then master
' rows inside the caller's transaction. When every division is selected, those two methods loop
' over dtDivision, so getDivisionId must fill it first. The other methods fill shared form fields
' (dtSubject, dtPromotionSetting, dtGradeDetails_Scholastic, newTabulation and the contains flags)
' from single queries, and later code reads those fields.
Imports System.Data.OleDb
Partial Public Class frmRankGeneration
    Inherits Form

    Private Sub deletePeriodicGeneration(ByVal tranObj As OleDbTransaction)
        Dim dtDelRank As New DataTable
        ' Joining to Students adds DivisionID, so ranked students can be filtered by division in
        ' memory without more database calls; the query runs on the caller's transaction so it
        ' sees rows written earlier in that transaction.
        dtDelRank = getDataTable("SELECT DISTINCT USAPeriodicRankList.TermId,USAPeriodicRankList.PeriodicAssessmentId, " & _
                    "USAPeriodicRankList.CourseId, USAPeriodicRankList.AdmissionNo, Students.DivisionID" & vbCrLf & _
                    "                  FROM USAPeriodicRankList INNER JOIN Students ON " & _
                    "USAPeriodicRankList.AdmissionNo = Students.AdmissionNo;", conSchool, tranObj)
        Dim dr() As DataRow
        ' -9999 marks the "all divisions" choice; each division row that getDivisionId put in
        ' dtDivision gets its own Select and its own pair of deletes.
        If CboDivison.SelectedValue = -9999L Then
            For cntDivision As Integer = 0 To dtDivision.Rows.Count - 1
                ' Because term, course, division and assessment are all fixed here, DISTINCT
                ' leaves one row per admission number, so the IN list built later has no repeats.
                dr = dtDelRank.Select("TermId=" & cboTerm.SelectedValue & " And CourseId=" & cboCourse.SelectedValue & " And DivisionId=" & dtDivision.Rows(cntDivision)("DivisionId") & " And PeriodicAssessmentId=" & CboAssessType.SelectedValue)
                deleteRankGeneration(dr, "USAPeriodicRankListDet", "USAPeriodicRankList", tranObj)
            Next
        Else
            dr = dtDelRank.Select("TermId=" & cboTerm.SelectedValue & " And CourseId=" & cboCourse.SelectedValue & " And DivisionId=" & CboDivison.SelectedValue & " And PeriodicAssessmentId=" & CboAssessType.SelectedValue)
            deleteRankGeneration(dr, "USAPeriodicRankListDet", "USAPeriodicRankList", tranObj)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as deletePeriodicGeneration, but for trial rank lists: the assessment combo's
    ''' value is matched against TrialId instead of PeriodicAssessmentId.
    ''' </summary>
    Private Sub deleteTrialGeneration(ByVal tranObj As OleDbTransaction)
        Dim dtDelRank As New DataTable
        dtDelRank = getDataTable("SELECT DISTINCT USATrialRankList.TermId,USATrialRankList.TrialId, " & _
                    "USATrialRankList.CourseId, USATrialRankList.AdmissionNo, Students.DivisionID" & vbCrLf & _
                    "                  FROM USATrialRankList INNER JOIN Students ON " & _
                    "USATrialRankList.AdmissionNo = Students.AdmissionNo;", conSchool, tranObj)
        Dim dr() As DataRow
        If CboDivison.SelectedValue = -9999L Then
            For cntDivision As Integer = 0 To dtDivision.Rows.Count - 1
                dr = dtDelRank.Select("TermId=" & cboTerm.SelectedValue & " And CourseId=" & cboCourse.SelectedValue & " And DivisionId=" & dtDivision.Rows(cntDivision)("DivisionId") & " And TrialId=" & CboAssessType.SelectedValue)
                deleteRankGeneration(dr, "USATrialRankListDet", "USATrialRankList", tranObj)
            Next
        Else
            dr = dtDelRank.Select("TermId=" & cboTerm.SelectedValue & " And CourseId=" & cboCourse.SelectedValue & " And DivisionId=" & CboDivison.SelectedValue & " And TrialId=" & CboAssessType.SelectedValue)
            deleteRankGeneration(dr, "USATrialRankListDet", "USATrialRankList", tranObj)
        End If
    End Sub

    ''' <summary>
    ''' Deletes the rank rows of the given students from a detail table and its master table. The
    ''' extra condition depends on the selected radio button, so the same students' rows from other
    ''' terms or assessments are kept.
    ''' </summary>
    Private Sub deleteRankGeneration(ByVal dr() As DataRow, ByVal tbDetails As String, _
                                             ByVal tbMaster As String, _
                                             ByVal tranObj As OleDbTransaction)
        Dim command As OleDbCommand
        Dim sSQL As String
        ' Starting with an always-true clause lets each branch below just append " And ..."
        ' whatever the mode, and leaves the filter as admission numbers only if no radio button is
        ' checked.
        Dim cond As String = " And 1=1"

        If rbnPeriAssess.Checked = True Then
            ' In periodic mode both the assessment and the term must match; the assessment column
            ' is left unqualified, so it must exist in only one of the joined tables.
            cond += " And PeriodicAssessmentId=" & CboAssessType.SelectedValue & " and " & tbMaster & ".TermId=" & cboTerm.SelectedValue
        End If
        If rbnAssess.Checked = True Then
            cond += " And " & tbMaster & ".TrialId=" & CboAssessType.SelectedValue & " and " & tbMaster & ".TermId=" & cboTerm.SelectedValue
        End If
        If rbnTerm.Checked = True Then
            ' Term mode removes every rank row of these students for the term, across all
            ' assessments.
            cond += " And " & tbMaster & ".TermId=" & cboTerm.SelectedValue
        End If

        ' With no matching rows no SQL runs, so an empty selection deletes nothing.
        If dr.Length > 0 = True Then
            Dim admsno As String = ""
            For admCount As Integer = 0 To dr.Length - 1
                ' Builds a comma list of admission numbers, e.g. rows 101 and 102 give "101,102,"
                ' and the trim below turns it into "101,102" for the IN clause. The values are
                ' placed unquoted, so admission numbers must be numeric.
                admsno += dr(admCount)("AdmissionNo") & ","
            Next
            admsno = admsno.TrimEnd(",")
            'Deleting old reciord from tbMaster and tbDetails
            'Deleting from tbDetails 
            '***************************************************
            sSQL = " DELETE FROM  " & tbDetails & " WHERE RankListId IN ( SELECT DISTINCT " & tbMaster & ".RankListId" & vbCrLf &
                      "                       FROM " & tbMaster & " INNER JOIN " & tbDetails & " ON " & tbMaster & ".RankListId = " & tbDetails & ".RankListId" & vbCrLf &
                      "                       WHERE " & tbMaster & ".AdmissionNo IN(" & admsno & ")" & cond & ")"
            command = New OleDbCommand(sSQL, conSchool, tranObj)
            ' Details go first because their subquery joins to tbMaster to find the RankListIds;
            ' if master rows were deleted first, the join would find nothing and the detail rows
            ' would remain.
            command.ExecuteNonQuery()
            'Deleting from tbMaster
            sSQL = " DELETE FROM  " & tbMaster & " WHERE RankListId IN ( SELECT DISTINCT " & tbMaster & ".RankListId" & vbCrLf &
                      "                       FROM " & tbMaster & " WHERE " & tbMaster & ".AdmissionNo IN(" & admsno & ")" & cond & ")"
            command = New OleDbCommand(sSQL, conSchool, tranObj)
            ' Both deletes share the caller's transaction, so a rollback there restores detail and
            ' master rows together.
            command.ExecuteNonQuery()
            '***************************************************
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds dtDivision and CboDivison.Tag from the division combo; the delete methods and other
    ''' code depend on it being current.
    ''' </summary>
    Private Sub getDivisionId()
        ' Clearing first keeps rows from an earlier selection out of the list.
        dtDivision.Rows.Clear()
        CboDivison.Tag = ""
        If CboDivison.SelectedValue = -9999L Then
            ' Index 0 is skipped, so only the real division entries after it are collected.
            ' dtDivision row chkCount-1 matches combo item chkCount.
            For chkCount As Integer = 1 To CboDivison.Items.Count - 1
                dtDivision.Rows.Add()
                If chkCount = 1 Then
                    Dim drv As DataRowView = CboDivison.Items(chkCount)
                    ' The first id starts the Tag with no leading comma; later ids are appended as
                    ' ",id", so ids 3, 5 and 7 give the Tag "3,5,7".
                    CboDivison.Tag = drv("Id").ToString
                    dtDivision.Rows(chkCount - 1)("DivisionId") = drv("Id").ToString
                Else
                    Dim drv As DataRowView = CboDivison.Items(chkCount)
                    CboDivison.Tag += "," & drv("Id").ToString
                    dtDivision.Rows(chkCount - 1)("DivisionId") = drv("Id").ToString
                End If
            Next
        Else
            ' For a single division, Tag holds just that id and dtDivision has one row, so callers
            ' can use either form the same way in both modes.
            CboDivison.Tag = CboDivison.SelectedValue
            dtDivision.Rows.Add()
            dtDivision.Rows(0)("DivisionId") = CboDivison.SelectedValue
        End If
    End Sub
    ''' <summary>
    ''' Reads the promotion setting of the selected course; when the course has none,
    ''' promotionMethodId keeps whatever value it had before.
    ''' </summary>
    Private Sub getPromotionSetting()
        Dim strSql As String = "Select PromotionSettingId, PromotionMethod,CourseId from USACoursePromotionSetting where CourseId=" & cboCourse.SelectedValue
        dtPromotionSetting = getDataTable(strSql, conSchool)
        If dtPromotionSetting.Rows.Count > 0 = True Then
            ' Only the first row is used, so a course is taken to have one promotion setting.
            promotionMethodId = dtPromotionSetting.Rows(0)("PromotionMethod")
        End If

    End Sub

    ''' <summary>
    ''' Rounds the percentage with ourRound before matching, so a value just above a band edge can
    ''' land in the next band; the first scale row whose Min/Max range holds the rounded value gives
    ''' the grade id. The scale must already be loaded by getGradeTypeCholastic and must cover the
    ''' value.
    ''' </summary>
    Private Function getGradeId(ByVal percentage As Decimal) As String
        Dim percent As Decimal = ourRound(percentage)
        Return dtGradeDetails_Scholastic.Select("MinPercentage<=" & percent & " AND MaxPercentage>=" & percent)(0)("GradeId")
    End Function

    ''' <summary>
    ''' Loads the grade scale used by getGradeId. It finds the grade type of the part-1 course part
    ''' that has trials in the selected term, then fetches that type's grade bands.
    ''' </summary>
    Private Sub getGradeTypeCholastic()
        ' A fresh empty table is set first, so if no grade type is found the field stays empty and
        ' no scale from an earlier course or term is left behind.
        dtGradeDetails_Scholastic = New DataTable
        Dim dtGradeType As DataTable
        Dim sSQL As String = " Select DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId," & _
                             " USACoursePart.GradeTypeId,  USACoursePart.PartId, USACourseSubjectTrial.TrialId " & _
                             " FROM ((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = " & _
                             "USACourseSubject.CoursePartId)  INNER JOIN USACourseSubjectAssessment On " & _
                             "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                             "INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId =  " & _
                             "USACourseSubjectTrial.CourseSubjectAssessmentId " & _
                             "WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USACoursePart.PartId)=" & gcnstPart1Id & "));"
        dtGradeType = getDataTable(sSQL, conSchool)
        If dtGradeType.Rows.Count > 0 = True Then
            sSQL = "Select USAGradeMaster.GradeId, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, " & _
                       "USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId" & vbCrLf &
                      "                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType.Rows(0)("GradeTypeId")
            dtGradeDetails_Scholastic = getDataTable(sSQL, conSchool)
        End If
    End Sub

    ''' <summary>
    ''' Sets newTabulation to show whether the selected course has a row in USATabulationMethod;
    ''' this check runs only for academic years at or after gls2019TabulationMethd.
    ''' </summary>
    Private Sub newTabulationUsedCourses()
        ' For earlier years the flag is not touched and keeps its previous value.
        If gAcademicYearDesc >= gls2019TabulationMethd Then
            'In new Tabulation system,the Grade of Co Scholastic Areas is calculated as per the grade scale set for each part.So, 1st term result calculation of passed tests for Co Scholastic Areas can not be reverted if newly created tests are added
            'To handle, this issue newTabulation is used by os_PartAssessmentMarks.Because upto SA1,the Co Scholastic areas need not be considered
            Dim cmd As New OleDbCommand
            Dim sql As String = "SELECT 1 FROM USATabulationMethod WHERE CourseId=" & cboCourse.SelectedValue
            ' ExecuteScalar returns Nothing when no row matches, so any found row, whatever its
            ' value, means the course uses the new method. This query does not run on a
            ' transaction.
            Dim str As Object = New OleDbCommand(sql, conSchool).ExecuteScalar()
            If Not str Is Nothing Then
                newTabulation = True
            Else
                newTabulation = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets containsPT_NB_SE to True only when the selected periodic assessment, for this course
    ''' and term, includes all three assessment kinds: periodical test, notebook submission and
    ''' subject enrichment.
    ''' </summary>
    Private Sub periodicAssContainsPtNbSe()
        Dim dtPeriodic As New DataTable
        dtPeriodic = getDataTable("SELECT * FROM USACoursePeriodicAssessment WHERE CourseId=" & cboCourse.SelectedValue & _
                                  " AND TermId=" & cboTerm.SelectedValue & _
                                  " AND PeriodicAssessmentId=" & CboAssessType.SelectedValue & " ", conSchool)
        ' When no periodic rows exist the flag is not changed, so it may still hold the result of
        ' an earlier selection.
        If dtPeriodic.Rows.Count > 0 Then
            Dim pt() As DataRow = dtPeriodic.Select("AssessmentId=" & gcnstPeriodicalTestId)
            Dim nb() As DataRow = dtPeriodic.Select("AssessmentId=" & gcnstNoteBookSubmissionId)
            Dim se() As DataRow = dtPeriodic.Select("AssessmentId=" & gcnstSubjectEnrichmentActivityId)
            ' The non-short-circuit And is harmless here because each operand is only a length
            ' check.
            If pt.Length > 0 And nb.Length > 0 And se.Length > 0 Then
                containsPT_NB_SE = True
            Else
                containsPT_NB_SE = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same check as periodicAssContainsPtNbSe but for four kinds (pen-paper test, multiple
    ''' assessment, portfolio, subject enrichment); all four must be present for
    ''' containsPPt_MA_PF_SE to become True, and it is left unchanged when no rows exist.
    ''' </summary>
    Private Sub periodicAssContainsPpt_Ma_Pf_Se()
        Dim dtPeriodic As New DataTable
        dtPeriodic = getDataTable("SELECT * FROM USACoursePeriodicAssessment WHERE CourseId=" & cboCourse.SelectedValue & _
                                  " AND TermId=" & cboTerm.SelectedValue & _
                                  " AND PeriodicAssessmentId=" & CboAssessType.SelectedValue & " ", conSchool)
        If dtPeriodic.Rows.Count > 0 Then
            Dim pt() As DataRow = dtPeriodic.Select("AssessmentId=" & gcnstPenPaperTestId)
            Dim nb() As DataRow = dtPeriodic.Select("AssessmentId=" & gcnstMultipleAssessmentId)
            Dim se() As DataRow = dtPeriodic.Select("AssessmentId=" & gcnstSubjectEnrichmentActivityId)
            Dim pf() As DataRow = dtPeriodic.Select("AssessmentId=" & gcnstPortfolioId)
            If pt.Length > 0 And nb.Length > 0 And se.Length > 0 And pf.Length > 0 Then
                containsPPt_MA_PF_SE = True
            Else
                containsPPt_MA_PF_SE = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the grade bands of the grade type linked to the course's part-1 part, read on the
    ''' given transaction so it sees uncommitted rows; it is returned to the caller instead of being
    ''' stored in a field.
    ''' </summary>
    Private Function getGrade(ByVal tranObj As OleDbTransaction) As DataTable
        Dim dtGradeDetails As New DataTable
        dtGradeDetails = getDataTable("SELECT USAGradeMaster.GradeId,GradeName, USAGradeMaster.MinPercentage, " & _
                                   "USAGradeMaster.MaxPercentage " &
                                   "FROM USACoursePart INNER JOIN USAGradeMaster ON USACoursePart.GradeTypeId = USAGradeMaster.GradeTypeId " &
                                   "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id, conSchool, tranObj)
        Return dtGradeDetails
    End Function

    ''' <summary>
    ''' Fills dtSubject with the subjects that count for promotion, chosen by mode: term, periodic
    ''' assessment or trial. Column sets differ by mode: the trial branch does not return SubjectId
    ''' or ConsiderPromotion, so code reading dtSubject must not need those columns in that mode.
    ''' </summary>
    Private Sub getSubjects()
        Dim sql As String
        If rbnTerm.Checked = True Then
            ' Term mode takes subjects that have a trial in the selected term and an entry in
            ' USACourseFinalSetting, ordered by SlOrder.
            sql = "SELECT DISTINCT USACourseSubject.CourseSubjectId,USACourseSubject.SubjectId,SubjectName,ShortName," & _
                    "ConsiderPromotion,USACourseSubject.SlOrder " & vbCrLf & _
                    "                    FROM ((((USACourseSubjectTrial" & vbCrLf & _
                    "                    INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)" & vbCrLf & _
                    "                    INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)" & vbCrLf & _
                    "                    INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId)" & vbCrLf & _
                    "                    INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId)" & vbCrLf & _
                    "                    INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId=USACourseFinalSetting.CourseSubjectAssessmentId" & vbCrLf & _
                    "                    WHERE CourseId=" & cboCourse.SelectedValue & " AND PartId=" & gcnstPart1Id & " AND  USACourseSubjectTrial.TermId=" & _
                    cboTerm.SelectedValue & " AND ConsiderPromotion='Y' " & _
                    " GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, " & _
                    " USACourseSubjectAssessment.ConsiderPromotion,  USACourseSubject.SubjectId,USACourseSubject.SlOrder " & _
                    " ORDER BY USACourseSubject.SlOrder;"
            dtSubject = getDataTable(sql, conSchool)
        ElseIf rbnPeriAssess.Checked = True Then
            ' Periodic mode keeps subjects whose assessment type is one of those set for the
            ' chosen periodic assessment, course and term; ordering by ConsiderPromotion DESC puts
            ' 'Y' rows first, though the filter already allows only 'Y'.
            sql = " SELECT DISTINCT USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder,USASubjectMaster.SubjectId,USACourseSubjectAssessment.ConsiderPromotion " & _
                                 " FROM USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                                 " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                                 " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
                                 " WHERE USACoursePart.CourseId = " & cboCourse.SelectedValue & " And USACoursePart.PartId = " & gcnstPart1Id & _
                                 " And USACourseSubjectAssessment.ConsiderPromotion ='Y' " & _
                                 " And USACourseSubjectAssessment.AssessmentId IN( " & _
                                 " (SELECT DISTINCT AssessmentId FROM USACoursePeriodicAssessment " & _
                                 " WHERE PeriodicAssessmentId =" & CboAssessType.SelectedValue & " And CourseId = " & cboCourse.SelectedValue & _
                                 "  And TermId =" & cboTerm.SelectedValue & ") ) " & _
                                 " GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder,USASubjectMaster.SubjectId,USACourseSubjectAssessment.ConsiderPromotion " & _
                                 " ORDER BY USACourseSubjectAssessment.ConsiderPromotion DESC,USACourseSubject.SlOrder,USASubjectMaster.SubjectName"
            dtSubject = getDataTable(sql, conSchool)
        Else
            ' Trial mode keeps subjects having a trial with the selected TrialId in the selected
            ' term, ordered by SlOrder and then by name.
            sql = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, " & _
                       "USACourseSubject.SlOrder " &
                       "  FROM (USASubjectMaster INNER JOIN ((USACoursePart " & _
                       " INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN " & _
                       "(USAAssessmentMaster " & _
                       " INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON " & _
                       " USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = " & _
                       " USACourseSubject.SubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId =  " & _
                       "USACourseSubjectTrial.CourseSubjectAssessmentId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId= " & _
                       gcnstPart1Id & " And TrialId in(" & CboAssessType.SelectedValue & ") And TermId=" & cboTerm.SelectedValue & " and ConsiderPromotion='Y' " & _
                       " GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
            dtSubject = getDataTable(sql, conSchool)
        End If
    End Sub

End Class
