Imports System.Data.OleDb
Imports System.Globalization
Imports Microsoft.Reporting.WinForms

Partial Public Class frmGeneralTabulationRpt
    Inherits Form

    ''' <summary>
    ''' Fills dtRpt's Rank column, then returns the rows that match Condition plus the chosen top,
    ''' middle, last or percentage filter. When rbnAll is checked and the mode allows it, ranks come
    ''' from stored rank lists. Otherwise they are computed from Score. Rank-list lookups write a
    ''' rank to every dtRpt row whatever Condition says. Condition only limits score ranking, the
    ''' worst-rank lookup and the final Select. dtRpt is replaced by a new table built from its
    ''' sorted view. A caller that still holds the earlier DataTable sees neither the sort nor the
    ''' reordering of unranked rows.
    ''' </summary>
    Private Function Set_Rank(ByVal Condition As String) As DataRow()
        Dim ss = ""
        ' Rank does two jobs. In the score loops it is the running dense rank. After the branches
        ' it is the worst rank that the middle and last filters measure from. It starts at 0, so
        ' the first distinct score a loop sees moves it to 1.
        Dim Rank As Integer = 0
        ' Score holds the last distinct score seen by a dense-ranking loop and starts at the
        ' Decimal default of 0. A first row whose Score is 0 compares equal to that start value,
        ' so Rank does not advance and the row is written with Rank 0. With scores 0 and 0, both
        ' rows get 0, Rank ends at 0, and the worst-rank lookup below then runs.
        Dim Score As Decimal
        ' RankCriteria is the sort expression passed to DataTable.Select in each score loop. Every
        ' branch sets it to "Score DESC" right before its loop, so the empty start value is never
        ' passed to Select.
        Dim RankCriteria As String = ""
        Dim AssessIdArr, AssessIdArrSub As String, I, J As Integer

        ' Condition is later joined with " And ..." and passed to DataTable.Select, so it must be
        ' a complete filter expression. "1=1" keeps an empty one valid and matches every row.
        If Condition = "" Then Condition = "1=1"

        Dim cmdGet As New OleDbCommand
        ' Query holds the ConsiderPromotion lookup, Query1 holds the per-row rank lookup, and
        ' subjectwisequery holds an optional trailing SubjectId clause. Only the subjectwise
        ' detail queries with a CourseSubjectId taken from the row append that clause.
        Dim Query, Query1, subjectwisequery As String

        Query = ""
        Query1 = ""
        subjectwisequery = ""

        ' With rbnAll unchecked, ranks are always computed from Score by the final Else.
        If rbnAll.Checked = True Then
            ' dtblRank takes the result of each rank lookup in turn. It is replaced before it is
            ' read for every row, so a rank found for one student never carries over to the next
            ' through this variable.
            Dim dtblRank As DataTable
            ' Trial ranks are read from USATrialRankList and its detail table. The periodic and
            ' term branches below follow the same layout with their own tables.
            If rbnAssess.Checked = True Then

                ' With cboSubject at -9999, ranks are for the whole exam, or per subject row when
                ' chkSubjectwise is set. Any other value ranks only the chosen CourseSubjectId.
                If cboSubject.SelectedValue = -9999 Then
                    ' With ChkPromotionBased unchecked, no stored rank is read and ranks are
                    ' computed from Score for the rows that match Condition.
                    If ChkPromotionBased.Checked = True Then
                        ' When a division is chosen, DivisionRank is read whether rbnCourse or
                        ' rbnDivision is set.
                        If CboDivison.SelectedValue <> -9999 Then
                            ' In this case the lookup joins the detail table and is keyed by each
                            ' row's CourseSubjectId. Rows of the same student with different
                            ' subjects can therefore get different ranks.
                            If chkSubjectwise.Checked = True Then
                                ' One query runs per dtRpt row, so the time taken grows with the
                                ' number of rows.
                                For Cnt = 0 To dtRpt.Rows.Count - 1
                                    ' Cleared at the top of every row so that an OptionalSubjectId
                                    ' clause built for an earlier row is not appended to this
                                    ' row's query.
                                    subjectwisequery = ""
                                    ' OptionalSubjectId narrows the detail row to one SubjectId.
                                    ' Without it, any detail row for the CourseSubjectId can
                                    ' match, and the first one returned is used.
                                    If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                        ' The fragment starts with AND and lands inside the outer
                                        ' WHERE parentheses, after the CourseSubjectId test. An
                                        ' OptionalSubjectId of 7 adds AND
                                        ' ((USATrialRankListDet.SubjectId)=7) to the statement.
                                        subjectwisequery = "AND ((USATrialRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & ")"
                                    End If
                                    ' A row whose CourseSubjectId comes back empty from uNullStr
                                    ' gets no query and keeps the Rank it already held.
                                    If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("CourseSubjectId")) <> "" Then
                                        ' Here the term comes from cboTerm, while the
                                        ' non-subjectwise query below takes TermId from the row.
                                        Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankListDet.CourseSubjectId, USATrialRankListDet.DivisionRank, USATrialRankListDet.SubjectId
                                                        FROM (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                                        WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(Cnt).Item("TrialId") & ") AND ((USATrialRankListDet.CourseSubjectId)=" & dtRpt.Rows(Cnt).Item("CourseSubjectId") & " ) " & subjectwisequery & ")"
                                        ' Query1 puts AdmissionNo, CourseId, DivisionID, TrialId
                                        ' and CourseSubjectId from the row, plus cboTerm's
                                        ' SelectedValue, into the SQL without quotes. Each value
                                        ' must therefore render as a number for the statement to
                                        ' run.
                                        dtblRank = New DataTable
                                        ' getDataTable runs Query1 on conSchool. Its result
                                        ' replaces the empty table created on the line before, so
                                        ' only the rows it returns are examined.
                                        dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                        ' Only the first returned row is read. A student with no
                                        ' stored rank keeps whatever Rank the row already held.
                                        If dtblRank.Rows.Count > 0 Then
                                            ' The stored DivisionRank is copied as it comes back,
                                            ' so its type and a NULL value go straight into Rank.
                                            ' The score loops instead write an Integer through
                                            ' SetField.
                                            dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                        Else
                                        End If
                                    End If
                                Next
                            Else
                                ' Without chkSubjectwise the lookup reads only the header table,
                                ' one rank per student and trial. Every dtRpt row sharing the same
                                ' student, course, division, term and trial therefore receives the
                                ' same rank.
                                For Cnt = 0 To dtRpt.Rows.Count - 1
                                    ' Unlike the subjectwise query above, TermId is taken from the
                                    ' dtRpt row here.
                                    Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankList.DivisionRank
                                                FROM USATrialRankList INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                                WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & dtRpt.Rows(Cnt).Item("TermId") & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(Cnt).Item("TrialId") & "))"
                                    dtblRank = New DataTable
                                    dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                    If dtblRank.Rows.Count > 0 Then
                                        dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                    Else
                                    End If
                                Next
                            End If
                        Else
                            ' CboDivison is -9999 here, so rbnCourse or rbnDivision decides below
                            ' whether CourseRank or DivisionRank is copied. The chkSubjectwise
                            ' test picks between the detail and header tables.
                            If chkSubjectwise.Checked = True Then
                                ' If neither rbnCourse nor rbnDivision is checked, this branch
                                ' gives no ranks.
                                If rbnCourse.Checked = True Then
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        subjectwisequery = ""
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                            subjectwisequery = "AND ((USATrialRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & ")"
                                        End If
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("CourseSubjectId")) <> "" Then
                                            ' Same lookup as the division case above, but it reads
                                            ' the course-wide rank for the subject.
                                            Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankListDet.CourseSubjectId, USATrialRankListDet.CourseRank, USATrialRankListDet.SubjectId
                                    FROM (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(Cnt).Item("TrialId") & ") AND ((USATrialRankListDet.CourseSubjectId)=" & dtRpt.Rows(Cnt).Item("CourseSubjectId") & " ) " & subjectwisequery & ")"
                                            ' Even when CourseRank is read, the WHERE keeps a test
                                            ' that Students.DivisionID equals the row's
                                            ' DivisionID. A student whose Students record shows
                                            ' another division gets no row back and keeps the Rank
                                            ' the row already had.
                                            dtblRank = New DataTable
                                            dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                            If dtblRank.Rows.Count > 0 Then
                                                dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("CourseRank")
                                            Else
                                            End If
                                        End If
                                    Next
                                ElseIf rbnDivision.Checked = True Then
                                    ' This loop repeats the rbnCourse loop above step for step. It
                                    ' differs only in selecting and copying DivisionRank instead
                                    ' of CourseRank, under the same keys and the same
                                    ' OptionalSubjectId clause.
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        subjectwisequery = ""
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                            subjectwisequery = "AND ((USATrialRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & ")"
                                        End If
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("CourseSubjectId")) <> "" Then
                                            Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankListDet.CourseSubjectId, USATrialRankListDet.DivisionRank, USATrialRankListDet.SubjectId
                                    FROM (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(Cnt).Item("TrialId") & ") AND ((USATrialRankListDet.CourseSubjectId)=" & dtRpt.Rows(Cnt).Item("CourseSubjectId") & " ) " & subjectwisequery & ")"
                                            dtblRank = New DataTable
                                            dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                            If dtblRank.Rows.Count > 0 Then
                                                dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                            Else
                                            End If
                                        End If
                                    Next
                                End If
                            Else
                                ' The header lookups below use no detail join, so
                                ' OptionalSubjectId and CourseSubjectId are not consulted. Every
                                ' dtRpt row is queried, including rows whose CourseSubjectId is
                                ' empty.
                                If rbnCourse.Checked = True Then
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        ' Header ranks: one stored rank per student for the whole
                                        ' exam, with TermId taken from the row.
                                        Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankList.CourseRank
                                                FROM USATrialRankList INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                                WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & dtRpt.Rows(Cnt).Item("TermId") & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(Cnt).Item("TrialId") & "))"
                                        dtblRank = New DataTable
                                        dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                        If dtblRank.Rows.Count > 0 Then
                                            dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("CourseRank")
                                        Else
                                        End If
                                    Next
                                ElseIf rbnDivision.Checked = True Then
                                    ' Same keys as the rbnCourse header loop above. It copies the
                                    ' header DivisionRank, so all rows of one student, term and
                                    ' trial share the value.
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankList.DivisionRank
                                                FROM USATrialRankList INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                                WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & dtRpt.Rows(Cnt).Item("TermId") & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(Cnt).Item("TrialId") & "))"
                                        dtblRank = New DataTable
                                        dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                        If dtblRank.Rows.Count > 0 Then
                                            dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                        Else
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Else
                        ' Dense ranking. Rows are walked from the highest Score down, and Rank
                        ' only advances when the score differs from the previous one. Tied rows
                        ' share a rank and no numbers are skipped. Example: scores 95, 95, 90 and
                        ' 80 give ranks 1, 1, 2 and 3. Rows outside Condition and rows with a NULL
                        ' Score get no rank from this loop. After the loop Rank holds the worst
                        ' rank given, and the range filters below use it.
                        RankCriteria = "Score DESC"
                        ' Appending the Score test needs Condition to be a full expression. It
                        ' also keeps NULL scores out of the walk.
                        For Each dr As DataRow In dtRpt.Select(Condition & " And Score Is Not Null ", RankCriteria)
                            ' The Select has already excluded NULL scores, so the 0 fallback
                            ' inside IIf is not reached for these rows. IIf evaluates both of its
                            ' branches before choosing, and here both are readable.
                            If Score <> IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score")) Then
                                ' Score moves to the new value before Rank advances, so the next
                                ' row is compared with the latest distinct score. After 95 and 95,
                                ' Score is 95 and Rank is 1. A following 90 sets Score to 90 and
                                ' Rank to 2.
                                Score = IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score"))
                                Rank = Rank + 1
                            End If
                            ' SetField writes Rank as an Integer. Rows skipped by the Select keep
                            ' their earlier value.
                            dr.SetField(Of Integer)("Rank", Rank)
                        Next
                    End If
                Else

                    ' Whether stored ranks may be used for a chosen subject depends on
                    ' ConsiderPromotion in USACourseSubjectAssessment for that CourseSubjectId.
                    Query = "  Select DISTINCT USACourseSubjectAssessment.ConsiderPromotion, USACourseSubjectAssessment.CourseSubjectId
                            From USACourseSubjectAssessment
                            Where (((USACourseSubjectAssessment.CourseSubjectId) = " & cboSubject.SelectedValue & "))"
                    ' The command runs on conSchool and reads ConsiderPromotion for the subject in
                    ' cboSubject. The query text places cboSubject's SelectedValue unquoted, so it
                    ' must render as a number.
                    Dim strConcatPromotion = New OleDbCommand(Query, conSchool)
                    ' ExecuteScalar returns the first column of the first row, so only the
                    ' ConsiderPromotion of whichever DISTINCT row comes first counts. With no row
                    ' it returns Nothing, which does not equal "Y", so ranks are then computed
                    ' from Score. conSchool is not opened in this method, so it must already be
                    ' open.
                    If CStr(strConcatPromotion.ExecuteScalar) = "Y" Then
                        ' With no division chosen, rbnCourse or rbnDivision picks the rank column.
                        ' If neither is checked, no row gets a rank. With a division chosen (the
                        ' Else below), DivisionRank is always used.
                        If CboDivison.SelectedValue = -9999 Then
                            ' If neither rbnCourse nor rbnDivision is checked, no loop runs here
                            ' and Rank is still 0 afterwards. The worst-rank lookup below then
                            ' reads back whatever Rank values dtRpt already held for rows that
                            ' match Condition.
                            If rbnCourse.Checked = True Then
                                For T = 0 To dtRpt.Rows.Count - 1
                                    subjectwisequery = ""
                                    ' The CourseSubjectId in both queries comes from cboSubject,
                                    ' not from the row. Every row is therefore looked up for the
                                    ' same chosen subject, with OptionalSubjectId only narrowing
                                    ' which detail row answers.
                                    If mdlDatabase.uNullStr(dtRpt.Rows(T).Item("OptionalSubjectId")) <> "" Then
                                        ' SubCourseRank is aliased as CourseRank so that the read
                                        ' below uses one column name for both queries.
                                        Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankListDet.CourseSubjectId, USATrialRankListDet.SubCourseRank AS CourseRank, USATrialRankListDet.SubjectId
                                    FROM (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(T).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(T).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(T).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(T).Item("TrialId") & ") AND ((USATrialRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & ")  AND ((USATrialRankListDet.SubjectId)=" & dtRpt.Rows(T).Item("OptionalSubjectId") & "))"
                                    Else
                                        ' Without an optional subject, CourseRank is read from the
                                        ' detail row for the chosen subject.
                                        Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankListDet.CourseSubjectId, USATrialRankListDet.CourseRank, USATrialRankListDet.SubjectId
                                    FROM (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(T).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(T).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(T).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(T).Item("TrialId") & ") AND ((USATrialRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                                    End If
                                    dtblRank = New DataTable
                                    dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                    If dtblRank.Rows.Count > 0 Then
                                        dtRpt.Rows(T).Item("Rank") = dtblRank.Rows(0).Item("CourseRank")
                                    Else
                                    End If
                                Next
                            ElseIf rbnDivision.Checked = True Then
                                ' Division-rank counterpart of the rbnCourse loop above. With an
                                ' OptionalSubjectId the SubDivisionRank detail row for that
                                ' SubjectId is read. Otherwise any detail row of the chosen
                                ' subject can answer, and the first one returned is used.
                                For T = 0 To dtRpt.Rows.Count - 1
                                    subjectwisequery = ""
                                    If mdlDatabase.uNullStr(dtRpt.Rows(T).Item("OptionalSubjectId")) <> "" Then
                                        ' SubDivisionRank is aliased as DivisionRank so that the
                                        ' read below uses one column name for both queries.
                                        Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankListDet.CourseSubjectId, USATrialRankListDet.SubDivisionRank AS DivisionRank, USATrialRankListDet.SubjectId
                                    FROM (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(T).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(T).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(T).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(T).Item("TrialId") & ") AND ((USATrialRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialRankListDet.SubjectId)=" & dtRpt.Rows(T).Item("OptionalSubjectId") & "))"
                                    Else
                                        Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankListDet.CourseSubjectId, USATrialRankListDet.DivisionRank, USATrialRankListDet.SubjectId
                                    FROM (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(T).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(T).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(T).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(T).Item("TrialId") & ") AND ((USATrialRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                                    End If

                                    dtblRank = New DataTable
                                    dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                    If dtblRank.Rows.Count > 0 Then
                                        dtRpt.Rows(T).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                    Else
                                    End If
                                Next
                            End If
                        Else
                            ' A division is chosen, so the division-wide rank for the subject is
                            ' used whichever of rbnCourse or rbnDivision is set.
                            For T = 0 To dtRpt.Rows.Count - 1
                                subjectwisequery = ""
                                If mdlDatabase.uNullStr(dtRpt.Rows(T).Item("OptionalSubjectId")) <> "" Then
                                    ' TrialId comes from the row and the term from cboTerm, so
                                    ' rows from several trials are each matched against their own
                                    ' trial but always within the one chosen term.
                                    Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankListDet.CourseSubjectId, USATrialRankListDet.SubDivisionRank AS DivisionRank, USATrialRankListDet.SubjectId
                                    FROM (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(T).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(T).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(T).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(T).Item("TrialId") & ") AND ((USATrialRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialRankListDet.SubjectId)=" & dtRpt.Rows(T).Item("OptionalSubjectId") & "))"
                                Else
                                    Query1 = "SELECT USATrialRankList.AdmissionNo, Students.Name, USATrialRankList.CourseId, Students.DivisionID, USATrialRankList.TermId, USATrialRankList.TrialId, USATrialRankListDet.CourseSubjectId, USATrialRankListDet.DivisionRank, USATrialRankListDet.SubjectId
                                    FROM (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) INNER JOIN Students ON USATrialRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATrialRankList.AdmissionNo)=" & dtRpt.Rows(T).Item("AdmissionNo") & ") AND ((USATrialRankList.CourseId)=" & dtRpt.Rows(T).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(T).Item("DivisionID") & ") AND ((USATrialRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialRankList.TrialId)=" & dtRpt.Rows(T).Item("TrialId") & ") AND ((USATrialRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                                End If
                                ' A row whose student has no stored rank for this trial and
                                ' subject returns no rows, so it keeps its Rank. If that Rank is
                                ' NULL, the row ends up among the unranked rows moved after the
                                ' sort.
                                dtblRank = New DataTable
                                dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                If dtblRank.Rows.Count > 0 Then
                                    dtRpt.Rows(T).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                Else
                                End If
                            Next
                        End If
                    Else
                        ' ConsiderPromotion is not "Y", so the subject is ranked by Score with the
                        ' same dense ranking as above.
                        RankCriteria = "Score DESC"
                        ' Only rows matching Condition with a non-NULL Score are walked. Rank
                        ' therefore counts distinct scores within that subset, not within the
                        ' whole of dtRpt.
                        For Each dr As DataRow In dtRpt.Select(Condition & " And Score Is Not Null ", RankCriteria)
                            ' Scores 88.5, 88.5 and 70 give ranks 1, 1 and 2. Decimal values
                            ' compare by value, so 88.50 and 88.5 are equal here and share a rank.
                            If Score <> IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score")) Then
                                Score = IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score"))
                                Rank = Rank + 1
                            End If
                            dr.SetField(Of Integer)("Rank", Rank)
                        Next
                    End If
                End If
            ElseIf rbnPeriAssess.Checked = True Then
                ' Periodic assessments follow the trial layout, keyed by PeriodicAssessmentId
                ' instead of TrialId.
                If cboSubject.SelectedValue = -9999 Then
                    If ChkPromotionBased.Checked = True Then
                        If CboDivison.SelectedValue <> -9999 Then
                            ' As in the trial branch, the subjectwise case reads the periodic
                            ' detail table once per row that has a CourseSubjectId. The header
                            ' case below reads one rank per student and assessment.
                            If chkSubjectwise.Checked = True Then
                                For Cnt = 0 To dtRpt.Rows.Count - 1
                                    subjectwisequery = ""
                                    If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                        ' Restricts the periodic detail row to the student's
                                        ' optional SubjectId.
                                        subjectwisequery = "AND ((USAPeriodicRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & ")"
                                    End If
                                    If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("CourseSubjectId")) <> "" Then
                                        ' PeriodicAssessmentId and CourseSubjectId come from the
                                        ' row while the term comes from cboTerm. A row whose own
                                        ' TermId differs from cboTerm's value is still matched
                                        ' against cboTerm's term.
                                        Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankListDet.CourseSubjectId, USAPeriodicRankListDet.DivisionRank, USAPeriodicRankListDet.SubjectId
                                    FROM (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(Cnt).Item("PeriodicAssessmentId") & ") AND ((USAPeriodicRankListDet.CourseSubjectId)=" & dtRpt.Rows(Cnt).Item("CourseSubjectId") & " ) " & subjectwisequery & ")"
                                        ' The row values and cboTerm's value are placed in Query1
                                        ' unquoted, so each must render as a number for the
                                        ' periodic statement to run.
                                        dtblRank = New DataTable
                                        dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                        If dtblRank.Rows.Count > 0 Then
                                            dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                        Else
                                        End If
                                    End If
                                Next
                            Else
                                For Cnt = 0 To dtRpt.Rows.Count - 1
                                    ' The term comes from the dtRpt row here, not from cboTerm.
                                    Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankList.DivisionRank
                                                FROM USAPeriodicRankList INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                                WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & dtRpt.Rows(Cnt).Item("TermId") & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(Cnt).Item("PeriodicAssessmentId") & "))"
                                    dtblRank = New DataTable
                                    dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                    ' When no stored periodic rank is found, the row's Rank is
                                    ' left as it was. Rows left with a NULL Rank are moved behind
                                    ' the ranked rows later, because chkSubjectwise is off in this
                                    ' loop.
                                    If dtblRank.Rows.Count > 0 Then
                                        dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                    Else
                                    End If
                                Next
                            End If
                        Else
                            ' CboDivison is -9999 for the periodic lookups below. If neither
                            ' rbnCourse nor rbnDivision is checked, none of them run and no
                            ' periodic rank is read.
                            If chkSubjectwise.Checked = True Then
                                If rbnCourse.Checked = True Then
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        subjectwisequery = ""
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                            subjectwisequery = "AND ((USAPeriodicRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & ")"
                                        End If
                                        ' Rows whose CourseSubjectId comes back empty from
                                        ' uNullStr are not queried, so they keep their earlier
                                        ' Rank. In this subjectwise mode such rows stay where the
                                        ' ascending sort puts them.
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("CourseSubjectId")) <> "" Then
                                            Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankListDet.CourseSubjectId, USAPeriodicRankListDet.CourseRank, USAPeriodicRankListDet.SubjectId
                                    FROM (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(Cnt).Item("PeriodicAssessmentId") & ") AND ((USAPeriodicRankListDet.CourseSubjectId)=" & dtRpt.Rows(Cnt).Item("CourseSubjectId") & " ) " & subjectwisequery & ")"
                                            dtblRank = New DataTable
                                            dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                            If dtblRank.Rows.Count > 0 Then
                                                ' CourseRank is copied from the first returned row.
                                                ' The rbnDivision loop that follows reads
                                                ' DivisionRank under identical keys and clause.
                                                dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("CourseRank")
                                            Else
                                            End If
                                        End If
                                    Next
                                ElseIf rbnDivision.Checked = True Then
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        subjectwisequery = ""
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                            subjectwisequery = "AND ((USAPeriodicRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & ")"
                                        End If
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("CourseSubjectId")) <> "" Then
                                            Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankListDet.CourseSubjectId, USAPeriodicRankListDet.DivisionRank, USAPeriodicRankListDet.SubjectId
                                    FROM (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(Cnt).Item("PeriodicAssessmentId") & ") AND ((USAPeriodicRankListDet.CourseSubjectId)=" & dtRpt.Rows(Cnt).Item("CourseSubjectId") & " ) " & subjectwisequery & ")"
                                            dtblRank = New DataTable
                                            dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                            If dtblRank.Rows.Count > 0 Then
                                                dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                            Else
                                            End If
                                        End If
                                    Next
                                End If
                            Else
                                ' Header periodic lookup with CboDivison at -9999. TermId and
                                ' PeriodicAssessmentId both come from the row, and the CourseRank
                                ' of the student's header record is copied.
                                If rbnCourse.Checked = True Then
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankList.CourseRank
                                                FROM USAPeriodicRankList INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                                WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & dtRpt.Rows(Cnt).Item("TermId") & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(Cnt).Item("PeriodicAssessmentId") & "))"
                                        dtblRank = New DataTable
                                        dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                        If dtblRank.Rows.Count > 0 Then
                                            dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("CourseRank")
                                        Else
                                        End If
                                    Next
                                ElseIf rbnDivision.Checked = True Then
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankList.DivisionRank
                                                FROM USAPeriodicRankList INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                                WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & dtRpt.Rows(Cnt).Item("TermId") & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(Cnt).Item("PeriodicAssessmentId") & "))"
                                        dtblRank = New DataTable
                                        dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                        If dtblRank.Rows.Count > 0 Then
                                            dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                        Else
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Else
                        RankCriteria = "Score DESC"
                        ' The ranks are written into the current dtRpt before the sort below.
                        ' ToTable then carries them into the new, sorted table.
                        For Each dr As DataRow In dtRpt.Select(Condition & " And Score Is Not Null ", RankCriteria)
                            If Score <> IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score")) Then
                                Score = IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score"))
                                Rank = Rank + 1
                            End If
                            dr.SetField(Of Integer)("Rank", Rank)
                        Next
                    End If
                Else
                    ' Same ConsiderPromotion query as the trial branch. It is keyed only by
                    ' cboSubject's value, so the answer does not depend on which periodic
                    ' assessment a row belongs to.
                    Query = "  Select DISTINCT USACourseSubjectAssessment.ConsiderPromotion, USACourseSubjectAssessment.CourseSubjectId
                            From USACourseSubjectAssessment
                            Where (((USACourseSubjectAssessment.CourseSubjectId) = " & cboSubject.SelectedValue & "))"
                    ' If the first ConsiderPromotion value is NULL, ExecuteScalar returns DBNull
                    ' and CStr raises InvalidCastException. Set_Rank has no handler, so that
                    ' exception passes straight to its caller.
                    Dim strConcatPromotion = New OleDbCommand(Query, conSchool)
                    ' Same ConsiderPromotion rule as the trial branch. Only the first row's value
                    ' counts, and no row means ranking by Score.
                    If CStr(strConcatPromotion.ExecuteScalar) = "Y" Then
                        If CboDivison.SelectedValue = -9999 Then
                            If rbnCourse.Checked = True Then
                                For I = 0 To dtRpt.Rows.Count - 1
                                    subjectwisequery = ""
                                    If mdlDatabase.uNullStr(dtRpt.Rows(I).Item("OptionalSubjectId")) <> "" Then
                                        ' SubCourseRank is aliased as CourseRank so the read below
                                        ' does not depend on which query ran.
                                        Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankListDet.CourseSubjectId, USAPeriodicRankListDet.SubCourseRank AS CourseRank, USAPeriodicRankListDet.SubjectId
                                    FROM (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(I).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(I).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(I).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(I).Item("PeriodicAssessmentId") & ") AND ((USAPeriodicRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & ")  AND ((USAPeriodicRankListDet.SubjectId)=" & dtRpt.Rows(I).Item("OptionalSubjectId") & "))"
                                    Else
                                        Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankListDet.CourseSubjectId, USAPeriodicRankListDet.CourseRank, USAPeriodicRankListDet.SubjectId
                                    FROM (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(I).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(I).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(I).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(I).Item("PeriodicAssessmentId") & ") AND ((USAPeriodicRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                                    End If
                                    dtblRank = New DataTable
                                    dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                    If dtblRank.Rows.Count > 0 Then
                                        dtRpt.Rows(I).Item("Rank") = dtblRank.Rows(0).Item("CourseRank")
                                    Else
                                    End If
                                Next
                            ElseIf rbnDivision.Checked = True Then
                                ' Division-rank counterpart of the loop above, with
                                ' SubDivisionRank read for rows that have an OptionalSubjectId.
                                ' When neither radio button is checked, neither loop runs.
                                For I = 0 To dtRpt.Rows.Count - 1
                                    subjectwisequery = ""
                                    If mdlDatabase.uNullStr(dtRpt.Rows(I).Item("OptionalSubjectId")) <> "" Then
                                        ' SubDivisionRank is aliased as DivisionRank so the read
                                        ' below does not depend on which query ran.
                                        Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankListDet.CourseSubjectId, USAPeriodicRankListDet.SubDivisionRank AS DivisionRank, USAPeriodicRankListDet.SubjectId
                                    FROM (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(I).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(I).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(I).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(I).Item("PeriodicAssessmentId") & ") AND ((USAPeriodicRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USAPeriodicRankListDet.SubjectId)=" & dtRpt.Rows(I).Item("OptionalSubjectId") & "))"
                                    Else
                                        Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankListDet.CourseSubjectId, USAPeriodicRankListDet.DivisionRank, USAPeriodicRankListDet.SubjectId
                                    FROM (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(I).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(I).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(I).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(I).Item("PeriodicAssessmentId") & ") AND ((USAPeriodicRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                                    End If

                                    dtblRank = New DataTable
                                    dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                    If dtblRank.Rows.Count > 0 Then
                                        dtRpt.Rows(I).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                    Else
                                    End If
                                Next
                            End If
                        Else
                            ' As in the trial branch, rbnCourse and rbnDivision are not consulted
                            ' here. Each row reads DivisionRank, or SubDivisionRank when it has an
                            ' OptionalSubjectId, for cboSubject's subject.
                            For I = 0 To dtRpt.Rows.Count - 1
                                subjectwisequery = ""
                                If mdlDatabase.uNullStr(dtRpt.Rows(I).Item("OptionalSubjectId")) <> "" Then
                                    Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankListDet.CourseSubjectId, USAPeriodicRankListDet.SubDivisionRank AS DivisionRank, USAPeriodicRankListDet.SubjectId
                                    FROM (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(I).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(I).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(I).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(I).Item("PeriodicAssessmentId") & ") AND ((USAPeriodicRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USAPeriodicRankListDet.SubjectId)=" & dtRpt.Rows(I).Item("OptionalSubjectId") & "))"
                                Else
                                    Query1 = "SELECT USAPeriodicRankList.AdmissionNo, Students.Name, USAPeriodicRankList.CourseId, Students.DivisionID, USAPeriodicRankList.TermId, USAPeriodicRankList.PeriodicAssessmentId, USAPeriodicRankListDet.CourseSubjectId, USAPeriodicRankListDet.DivisionRank, USAPeriodicRankListDet.SubjectId
                                    FROM (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) INNER JOIN Students ON USAPeriodicRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USAPeriodicRankList.AdmissionNo)=" & dtRpt.Rows(I).Item("AdmissionNo") & ") AND ((USAPeriodicRankList.CourseId)=" & dtRpt.Rows(I).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(I).Item("DivisionID") & ") AND ((USAPeriodicRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicRankList.PeriodicAssessmentId)=" & dtRpt.Rows(I).Item("PeriodicAssessmentId") & ") AND ((USAPeriodicRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                                End If
                                dtblRank = New DataTable
                                dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                If dtblRank.Rows.Count > 0 Then
                                    dtRpt.Rows(I).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                Else
                                End If
                            Next
                        End If
                    Else
                        ' Dense ranking by Score, as in the trial branch.
                        RankCriteria = "Score DESC"
                        For Each dr As DataRow In dtRpt.Select(Condition & " And Score Is Not Null ", RankCriteria)
                            ' With Condition "1=1" and scores 12, 10, 10 and 7, the walk gives
                            ' ranks 1, 2, 2 and 3, and Rank ends at 3 for the filters below.
                            If Score <> IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score")) Then
                                Score = IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score"))
                                Rank = Rank + 1
                            End If
                            dr.SetField(Of Integer)("Rank", Rank)
                        Next
                    End If
                End If
            ElseIf rbnTerm.Checked = True Then
                ' Term ranks need a chosen term. With cboTerm at -9999, ranks are computed from
                ' Score by the Else near the end of this branch.
                If cboTerm.SelectedValue <> -9999 Then
                    ' USATermRankList has no trial or periodic key, so every lookup in this branch
                    ' filters on cboTerm's value. Each student has at most one header rank per
                    ' course, division and term to read.
                    If cboSubject.SelectedValue = -9999 Then
                        If ChkPromotionBased.Checked = True Then
                            If CboDivison.SelectedValue <> -9999 Then
                                ' Subjectwise term ranks come from the term detail table, keyed by
                                ' the row's CourseSubjectId and narrowed by its OptionalSubjectId
                                ' when one is set.
                                If chkSubjectwise.Checked = True Then
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        subjectwisequery = ""
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                            ' Restricts the term detail row to the student's
                                            ' optional SubjectId.
                                            subjectwisequery = "AND ((USATermRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & ")"
                                        End If
                                        ' Rows with an empty CourseSubjectId get no term query and
                                        ' keep their Rank. The OptionalSubjectId clause built just
                                        ' above is then discarded when the next row resets it.
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("CourseSubjectId")) <> "" Then
                                            Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankListDet.CourseSubjectId, USATermRankListDet.DivisionRank, USATermRankListDet.SubjectId
                                    FROM (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATermRankListDet.CourseSubjectId)=" & dtRpt.Rows(Cnt).Item("CourseSubjectId") & " ) " & subjectwisequery & ")"
                                            ' Query1 places the row's AdmissionNo, CourseId,
                                            ' DivisionID and CourseSubjectId, and cboTerm's value,
                                            ' without quotes, so each must render as a number.
                                            dtblRank = New DataTable
                                            dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                            If dtblRank.Rows.Count > 0 Then
                                                dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                            Else
                                            End If
                                        End If
                                    Next
                                Else
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        ' Term header ranks have no trial or assessment key, so
                                        ' the student, course, division and term select the row.
                                        Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankList.DivisionRank
                                                FROM USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                                WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & "))"
                                        dtblRank = New DataTable
                                        dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                        If dtblRank.Rows.Count > 0 Then
                                            dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                        Else
                                        End If
                                    Next
                                End If
                            Else
                                ' CboDivison is -9999 for the term lookups below. chkSubjectwise
                                ' chooses between detail and header ranks, and the radio buttons
                                ' choose the column.
                                If chkSubjectwise.Checked = True Then
                                    If rbnCourse.Checked = True Then
                                        For Cnt = 0 To dtRpt.Rows.Count - 1
                                            subjectwisequery = ""
                                            If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                                subjectwisequery = "AND ((USATermRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & ")"
                                            End If
                                            If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("CourseSubjectId")) <> "" Then
                                                ' Only CourseRank is selected for copying, while the
                                                ' WHERE still requires Students.DivisionID to equal
                                                ' the row's DivisionID.
                                                Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankListDet.CourseSubjectId, USATermRankListDet.CourseRank, USATermRankListDet.SubjectId
                                    FROM (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATermRankListDet.CourseSubjectId)=" & dtRpt.Rows(Cnt).Item("CourseSubjectId") & " ) " & subjectwisequery & ")"
                                                dtblRank = New DataTable
                                                dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                                If dtblRank.Rows.Count > 0 Then
                                                    dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("CourseRank")
                                                Else
                                                End If
                                            End If
                                        Next
                                    ElseIf rbnDivision.Checked = True Then
                                        For Cnt = 0 To dtRpt.Rows.Count - 1
                                            subjectwisequery = ""
                                            If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                                subjectwisequery = "AND ((USATermRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & ")"
                                            End If
                                            If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("CourseSubjectId")) <> "" Then
                                                Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId,  USATermRankListDet.CourseSubjectId, USATermRankListDet.DivisionRank, USATermRankListDet.SubjectId
                                    FROM (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") AND ((USATermRankListDet.CourseSubjectId)=" & dtRpt.Rows(Cnt).Item("CourseSubjectId") & " ) " & subjectwisequery & ")"
                                                dtblRank = New DataTable
                                                dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                                If dtblRank.Rows.Count > 0 Then
                                                    dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                                Else
                                                End If
                                            End If
                                        Next
                                    End If
                                Else
                                    ' Header term ranks are read once per row. All rows of one
                                    ' student in the same course and division receive the same
                                    ' value, since the term is fixed by cboTerm.
                                    If rbnCourse.Checked = True Then
                                        For Cnt = 0 To dtRpt.Rows.Count - 1
                                            ' Course rank for the whole term, with the term taken
                                            ' from cboTerm.
                                            Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankList.CourseRank
                                                FROM USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                                WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") )"
                                            dtblRank = New DataTable
                                            dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                            If dtblRank.Rows.Count > 0 Then
                                                dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("CourseRank")
                                            Else
                                            End If
                                        Next
                                    ElseIf rbnDivision.Checked = True Then
                                        For Cnt = 0 To dtRpt.Rows.Count - 1
                                            ' This loop only queries rows whose TermId is
                                            ' non-empty through uNullStr. The other header loops
                                            ' query every row.
                                            If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("TermId")) <> "" Then
                                                ' The TermId test above only decides whether the
                                                ' query runs. The query itself filters on cboTerm's
                                                ' value, so any non-empty TermId leads to a lookup
                                                ' for the chosen term.
                                                Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankList.DivisionRank
                                                FROM USATermRankList INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                                WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ") )"
                                                dtblRank = New DataTable
                                                dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                                If dtblRank.Rows.Count > 0 Then
                                                    dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                                Else
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Else


                            RankCriteria = "Score DESC"
                            ' ChkPromotionBased is unchecked, so the term ranks come from Score
                            ' within Condition, with the same dense ranking used everywhere else
                            ' in this method.
                            For Each dr As DataRow In dtRpt.Select(Condition & " And Score Is Not Null ", RankCriteria)
                                If Score <> IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score")) Then
                                    Score = IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score"))
                                    Rank = Rank + 1
                                End If
                                dr.SetField(Of Integer)("Rank", Rank)
                            Next
                        End If
                    Else

                        Query = "  Select DISTINCT USACourseSubjectAssessment.ConsiderPromotion, USACourseSubjectAssessment.CourseSubjectId
                            From USACourseSubjectAssessment
                            Where (((USACourseSubjectAssessment.CourseSubjectId) = " & cboSubject.SelectedValue & "))"
                        ' Same ConsiderPromotion lookup on conSchool as in the other branches. A
                        ' NULL first value raises InvalidCastException at the CStr test in the
                        ' same way.
                        Dim strConcatPromotion = New OleDbCommand(Query, conSchool)
                        ' Same ConsiderPromotion rule: only the first row's value counts, and no
                        ' row means ranking by Score.
                        If CStr(strConcatPromotion.ExecuteScalar) = "Y" Then
                            ' CboDivison is -9999 here, so the radio buttons choose CourseRank or
                            ' DivisionRank. SubCourseRank or SubDivisionRank is used for rows with
                            ' an OptionalSubjectId.
                            If CboDivison.SelectedValue = -9999 Then
                                If rbnCourse.Checked = True Then
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        subjectwisequery = ""
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                            ' SubCourseRank is aliased as CourseRank so the read
                                            ' below does not depend on which query ran.
                                            Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankListDet.CourseSubjectId, USATermRankListDet.SubCourseRank AS CourseRank, USATermRankListDet.SubjectId
                                    FROM (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ")  AND ((USATermRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & ")  AND ((USATermRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & "))"
                                        Else
                                            Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankListDet.CourseSubjectId, USATermRankListDet.CourseRank, USATermRankListDet.SubjectId
                                    FROM (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ")  AND ((USATermRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                                        End If
                                        dtblRank = New DataTable
                                        dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                        If dtblRank.Rows.Count > 0 Then
                                            dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("CourseRank")
                                        Else
                                        End If
                                    Next
                                ElseIf rbnDivision.Checked = True Then
                                    For Cnt = 0 To dtRpt.Rows.Count - 1
                                        subjectwisequery = ""
                                        If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                            ' SubDivisionRank is aliased as DivisionRank so the
                                            ' read below does not depend on which query ran.
                                            Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankListDet.CourseSubjectId, USATermRankListDet.SubDivisionRank AS DivisionRank, USATermRankListDet.SubjectId
                                    FROM (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ")  AND ((USATermRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATermRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & "))"
                                        Else
                                            Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankListDet.CourseSubjectId, USATermRankListDet.DivisionRank, USATermRankListDet.SubjectId
                                    FROM (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ")  AND ((USATermRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                                        End If
                                        dtblRank = New DataTable
                                        dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                        If dtblRank.Rows.Count > 0 Then
                                            dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                        Else
                                        End If
                                    Next
                                End If
                            Else
                                ' With a division chosen, every row reads the division rank for
                                ' cboSubject's subject, whichever radio button is set.
                                For Cnt = 0 To dtRpt.Rows.Count - 1
                                    subjectwisequery = ""
                                    If mdlDatabase.uNullStr(dtRpt.Rows(Cnt).Item("OptionalSubjectId")) <> "" Then
                                        ' A division is chosen, so the subject's division rank is
                                        ' used. With an optional subject, that is SubDivisionRank.
                                        Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId,  USATermRankListDet.CourseSubjectId, USATermRankListDet.SubDivisionRank AS DivisionRank, USATermRankListDet.SubjectId
                                    FROM (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ")  AND ((USATermRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATermRankListDet.SubjectId)=" & dtRpt.Rows(Cnt).Item("OptionalSubjectId") & "))"
                                    Else
                                        Query1 = "SELECT USATermRankList.AdmissionNo, Students.Name, USATermRankList.CourseId, Students.DivisionID, USATermRankList.TermId, USATermRankListDet.CourseSubjectId, USATermRankListDet.DivisionRank, USATermRankListDet.SubjectId
                                    FROM (USATermRankList INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId) INNER JOIN Students ON USATermRankList.AdmissionNo = Students.AdmissionNo
                                    WHERE (((USATermRankList.AdmissionNo)=" & dtRpt.Rows(Cnt).Item("AdmissionNo") & ") AND ((USATermRankList.CourseId)=" & dtRpt.Rows(Cnt).Item("CourseId") & ") AND ((Students.DivisionID)=" & dtRpt.Rows(Cnt).Item("DivisionID") & ") AND ((USATermRankList.TermId)=" & cboTerm.SelectedValue & ")  AND ((USATermRankListDet.CourseSubjectId)=" & cboSubject.SelectedValue & "))"
                                    End If
                                    dtblRank = New DataTable
                                    dtblRank = mdlDatabase.getDataTable(Query1, conSchool, Nothing)
                                    If dtblRank.Rows.Count > 0 Then
                                        dtRpt.Rows(Cnt).Item("Rank") = dtblRank.Rows(0).Item("DivisionRank")
                                    Else
                                    End If
                                Next
                            End If
                        Else
                            ' ConsiderPromotion is not "Y", so the term subject is ranked by
                            ' Score.
                            RankCriteria = "Score DESC"
                            For Each dr As DataRow In dtRpt.Select(Condition & " And Score Is Not Null ", RankCriteria)
                                ' Scores 40, 35, 35 and 35 give ranks 1, 2, 2 and 2, so Rank ends
                                ' at 2 although four rows were ranked.
                                If Score <> IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score")) Then
                                    Score = IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score"))
                                    Rank = Rank + 1
                                End If
                                dr.SetField(Of Integer)("Rank", Rank)
                            Next
                        End If
                    End If

                Else
                    ' No term is chosen, so the whole set is ranked by Score.
                    RankCriteria = "Score DESC"
                    ' With Condition "1=1" and scores 70, NULL and 60, the rows with 70 and 60 get
                    ' ranks 1 and 2. The NULL row keeps the Rank it had before this call.
                    For Each dr As DataRow In dtRpt.Select(Condition & " And Score Is Not Null ", RankCriteria)
                        If Score <> IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score")) Then
                            Score = IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score"))
                            Rank = Rank + 1
                        End If
                        dr.SetField(Of Integer)("Rank", Rank)
                    Next
                End If
            End If
        Else
            ' rbnAll is unchecked, so every mode is ranked by Score with the same dense ranking.
            RankCriteria = "Score DESC"
            ' This is the only ranking step when rbnAll is off. Stored rank lists are not read at
            ' all, whatever the other option boxes show.
            For Each dr As DataRow In dtRpt.Select(Condition & " And Score Is Not Null ", RankCriteria)
                ' Scores 50, 50 and 50 all get rank 1 and Rank ends at 1. A last filter with N = 1
                ' then becomes Rank > 0 and keeps all three rows.
                If Score <> IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score")) Then
                    Score = IIf(IsDBNull(dr.Item("Score")), 0, dr.Item("Score"))
                    Rank = Rank + 1
                End If
                dr.SetField(Of Integer)("Rank", Rank)
            Next
        End If

        ' Both branches sort and look up the worst rank in the same way. Only the later move of
        ' unranked rows differs between them.
        If chkSubjectwise.Checked = False Then
            ' In an ascending DataView sort, DBNull orders before every value, so unranked rows
            ' land at the top here. The block near the end moves them behind the ranked rows when
            ' chkSubjectwise is off.
            dtRpt.DefaultView.Sort = "Rank ASC"
            ' ToTable builds a new DataTable in view order, and dtRpt is pointed at it. DataRow
            ' references taken from the old table are not rows of the new one.
            dtRpt = dtRpt.DefaultView.ToTable()
            ' DTT_R only serves to read the first row of drR as a table row. It is not used after
            ' the worst rank is taken from it.
            Dim DTT_R As DataTable

            ' The stored-rank paths never change Rank, so it is still 0 after them and the worst
            ' rank is read back from the table. The score paths leave Rank at the worst rank they
            ' gave and skip this lookup. The middle and last filters below depend on Rank holding
            ' that worst rank.
            If Rank = 0 Then
                Dim drR As DataRow()
                ' Sorting by Rank DESC puts the largest rank first, so row 0 holds the worst rank
                ' among rows that match Condition. If no such row has a rank, Rank stays 0.
                drR = dtRpt.Select("Rank IS NOT NULL and  " + Condition, "Rank DESC")
                ' CopyToDataTable raises InvalidOperationException on an empty array, so this
                ' count test has to stay in front of it.
                If drR.Count > 0 Then
                    DTT_R = drR.CopyToDataTable()
                    ' The stored value is converted to Integer on assignment to Rank.
                    Rank = DTT_R.Rows(0)("Rank")
                End If
            End If
        Else
            ' Same sort as the non-subjectwise branch. It puts NULL ranks first, and they are not
            ' moved later in this mode.
            dtRpt.DefaultView.Sort = "Rank ASC"
            ' dtRpt now refers to the new sorted table. The rows returned at the end, and any rows
            ' selected after this point, belong to that table and not to the one ranked above.
            dtRpt = dtRpt.DefaultView.ToTable()
            Dim DTT_R As DataTable
            If Rank = 0 Then
                Dim drR As DataRow()
                ' Condition is appended after "and". A Condition that contains its own Or needs
                ' parentheses, because And binds tighter than Or in a DataTable filter. "A=1 Or
                ' B=2" would let B=2 rows with a NULL Rank through.
                drR = dtRpt.Select("Rank IS NOT NULL and  " + Condition, "Rank DESC")
                If drR.Count > 0 Then
                    DTT_R = drR.CopyToDataTable()
                    Rank = DTT_R.Rows(0)("Rank")
                End If
            End If
        End If
        ' Only the first checked option whose text is not empty adds a filter. The rest are
        ' ignored.
        If rbnTop.Checked = True And txtTop.Text <> "" Then
            ' Val reads the leading number of txtTop's text, and that number goes into the
            ' filter. Rows tied at the cut-off all pass because they share a rank.
            Condition = Condition & " And Rank <= " & Val(txtTop.Text).ToString(CultureInfo.InvariantCulture)
        ElseIf rbnAverage.Checked = True And txtAverage.Text <> "" Then
            ' fromrank and torank are Double, so halves survive. An odd worst rank or an odd N
            ' gives bounds such as 15.5, and the Integer Rank then compares against the exact half
            ' value.
            Dim fromrank As Double
            Dim torank As Double
            ' Middle band of width N, centred on half the worst rank. Example: worst rank 40 and N
            ' = 10 give from 15 and to 25, which keeps ranks 16 to 25. Worst rank 41 gives 15.5
            ' and 25.5, which keeps the same ranks 16 to 25. Val reads the leading number of the
            ' text and returns 0 when there is none.
            fromrank = (Rank / 2) - (Val(txtAverage.Text) / 2)
            ' When N exceeds the worst rank, the lower bound drops below zero. Worst rank 10 and N
            ' = 30 give -10 and 20, which keeps every rank from 1 to 10. N = 0 gives equal bounds
            ' and no row passes.
            torank = (Rank / 2) + (Val(txtAverage.Text) / 2)
            ' The invariant culture writes bounds such as 15.5 with a point whatever the regional
            ' settings, which is the form the DataTable filter parser reads as a decimal number.
            Condition = Condition & " And Rank > " & fromrank.ToString(CultureInfo.InvariantCulture) & " And Rank <= " & torank.ToString(CultureInfo.InvariantCulture)
        ElseIf rbnLast.Checked = True And txtLast.Text <> "" Then
            ' Last N ranks. Example: worst rank 40 and N = 5 give Rank > 35, which keeps ranks 36
            ' to 40. Tied ranks can let more than N rows through.
            Condition = Condition & " And Rank > " & (Rank - Val(txtLast.Text)).ToString(CultureInfo.InvariantCulture)
        ElseIf rbnGreater.Checked = True And txtGreater.Text <> "" Then
            ' Val gives the leading number of the text. The bound is inclusive.
            Condition = Condition & " And Percentage >= " & Val(txtGreater.Text).ToString(CultureInfo.InvariantCulture)
        ElseIf rbnLesser.Checked = True And txtLesser.Text <> "" Then
            ' Val reads "60%" as 60, so the filter keeps rows with a Percentage of 60 or below.
            ' Text with no leading number gives 0.
            Condition = Condition & " And Percentage <= " & Val(txtLesser.Text).ToString(CultureInfo.InvariantCulture)
        ElseIf rbnBetween.Checked = True And (txtBWFrom.Text <> "" Or txtBWTo.Text <> "") Then
            ' Either bound may be left empty, and then only the other is applied. When From is
            ' greater than To, for example 80 and 60, no row can satisfy both and the result is
            ' empty.
            If txtBWFrom.Text <> "" Then
                Condition = Condition & " And Percentage >= " & Val(txtBWFrom.Text).ToString(CultureInfo.InvariantCulture)
            End If
            If txtBWTo.Text <> "" Then
                Condition = Condition & " And Percentage <= " & Val(txtBWTo.Text).ToString(CultureInfo.InvariantCulture)
            End If
        End If

        If chkSubjectwise.Checked = False Then
            ' Only the non-subjectwise result gets this step. In subjectwise mode, rows with a
            ' NULL Rank stay where the ascending sort put them, ahead of the ranked rows.
            Dim dtNewData As New DataTable 'Moves rows with NULL Values @ end of dataTable
            Dim drNULL As DataRow()
            ' Score DESC orders the unranked rows among themselves before they are appended.
            drNULL = dtRpt.Select("Rank IS NULL", "Score DESC")
            ' The count test comes before CopyToDataTable for the same reason as in the worst-rank
            ' lookup: an empty array would raise InvalidOperationException.
            If drNULL.Count > 0 Then
                Dim drSortedNotNull As DataRow()
                ' Rows are appended from a copy because the originals are removed from dtRpt in
                ' the loop below.
                dtNewData = drNULL.CopyToDataTable()
                ' Removing from the last index down keeps the indexes of the rows not yet visited
                ' valid.
                For k As Integer = dtRpt.Rows.Count - 1 To 0 Step -1
                    ' Each row's Rank is read by its index in the table that ToTable built, where
                    ' the NULL ranks sit first.
                    If IsDBNull(dtRpt.Rows(k).Item("Rank")) Then dtRpt.Rows.RemoveAt(k)
                Next
                ' Select on the copy returns its rows in Score DESC order, so unranked students
                ' are appended best score first.
                drSortedNotNull = dtNewData.Select("Rank IS NULL", "Score DESC")
                ' Removed rows are committed before the copies are added.
                dtRpt.AcceptChanges()
                ' drSortedNotNull holds every row of the copy, because the copy was built only
                ' from rows whose Rank is NULL. The loop therefore appends each of them exactly
                ' once.
                For D As Integer = 0 To drSortedNotNull.Count - 1
                    ' ImportRow adds a copy after all the ranked rows and keeps its values and row
                    ' state.
                    dtRpt.ImportRow(drSortedNotNull(D))
                Next
            End If
            ' Commits the imported rows so that the returned rows are all unchanged.
            dtRpt.AcceptChanges()
        End If
        ' Rank filters drop rows with a NULL Rank. Percentage filters do not, so unranked rows can
        ' still be returned.
        Return dtRpt.Select(Condition)
    End Function

End Class
