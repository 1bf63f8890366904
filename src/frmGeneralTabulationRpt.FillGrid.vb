Imports System.Data.OleDb

Partial Public Class frmGeneralTabulationRpt
    Inherits Form


    ''' <summary>
    ''' Builds dtRpt for the report chosen by the Assessment, Periodic Assessment or Term button,
    ''' optionally leaving out terminated students with no marks. It then rebuilds the grid headers
    ''' and hands over to FillGrid_By_Wisemethod.
    ''' </summary>
    Private Sub FillGrid()

        ' Cleared at the start so the previous run's exclusion list never reaches this run's
        ' filters.
        AvoidAdmnNo = ""

        ' query is reused throughout: it first holds the settings lookup, then in each mode the
        ' probe text and the report text, and at the end the header subject query. Each assignment
        ' replaces the last, so nothing built earlier survives into a later step.
        Dim query As String
        ' Each filter starts as 1 = 1, so later conditions can be appended with " And " without
        ' tracking which one comes first.
        Dim Condition As String = " 1 = 1 "
        ' ConditionStudents filters the outer student rows of both the probe and the report query
        ' in whichever mode runs. It names Students and Courses columns, so it fits only queries
        ' that join both tables at the outer level, which every probe and report query below does.
        Dim ConditionStudents As String = " 1 = 1 "
        ' FiledQuery is spliced into the SELECT of each inner aggregate. The outer queries read
        ' CourseSubjectId, SubjectName, ShortName and SlOrder from that derived table by name, so
        ' every mode must supply all four under those names, either as constants or as real
        ' columns.
        Dim FiledQuery As String = ""
        ' FiledSub follows a comma at the end of each inner GROUP BY, so every mode sets it before
        ' any query is built; left empty, that GROUP BY would end in a bare comma.
        Dim FiledSub As String = ""
        ' Unlike the others, this one is replaced rather than appended to, and it is used as a
        ' whole WHERE clause.
        Dim ConditionSubjects As String = " 1=1 "

        ' Started empty on every run; dtRpt is replaced by a copy of it at the end.
        dtDEMOFINAL = New DataTable
        ' Emptied before any query runs, so the search box is cleared even when this run ends
        ' early with no data.
        txtStudent.Text = ""

        ' This empty command is replaced when the settings query is built; cmd serves only that
        ' one lookup.
        Dim cmd As New OleDbCommand
        ' dtTemp is the only source of exclusion candidates. A student can reach the Not In list
        ' only by being in this table, so students who are not terminated are never left out by
        ' the passes below.
        Dim dtTemp As New DataTable
        ' Both the key and the value must match exactly for a row to be found. The doubled quotes
        ' in the Visual Basic literal become single double-quote characters, which delimit the two
        ' text values inside the SQL.
        query = "Select Params.SKey, Params.SValue " & vbCrLf _
              & "FROM Params" & vbCrLf _
              & "WHERE (((Params.SKey)=""Avoid_Terminated_Students_without_MarkEntry"") AND ((Params.SValue)=""True""))"


        ' Settings are read through conReg, while student and mark data come through conSchool.
        cmd = New OleDbCommand(query, conReg)
        ' Only whether Count is Nothing is used. ExecuteScalar gives the first column of the first
        ' row, here the SKey text, and that value itself is never read.
        Dim Count As New Object
        Count = cmd.ExecuteScalar
        ' chkcol is created only after the data has loaded, when the grid columns are rebuilt;
        ' nothing uses it before then.
        Dim chkcol As DataGridViewCheckBoxColumn
        Dim QueryTerminateStudent As String
        Dim ConditionTerminateStudent As String
        ' ExecuteScalar returns Nothing when no Params row matches, so terminated students are
        ' loaded only when the setting is stored as "True". Otherwise dtTemp stays an empty table
        ' and every exclusion pass below is skipped.
        If Count Is Nothing = False Then
            ' Built apart from ConditionStudents: only course and division narrow the terminated
            ' list, so section and gender never restrict which terminated students can be
            ' excluded.
            ConditionTerminateStudent = " 1=1 "
            ' A combo value of -9999 means no filter on that field; every combo check below
            ' follows the same rule.
            If cboCourse.SelectedValue <> -9999 Then
                ' CLng turns the combo value into a whole number before it is written into the SQL
                ' text, so a numeric literal is what reaches the query.
                ConditionTerminateStudent = ConditionTerminateStudent & " And Students.CourseID = " & CLng(cboCourse.SelectedValue)
            End If
            ' The division filter is independent of the course filter; either, both or neither may
            ' apply to the terminated list.
            If CboDivison.SelectedValue <> -9999 Then
                ConditionTerminateStudent = ConditionTerminateStudent & " And Students.DivisionID = " & CLng(CboDivison.SelectedValue)
            End If

            ' Returns every terminated student of the chosen course and division, with the course
            ' and division ids alongside; only AdmissionNo is read later, when the probe rows are
            ' matched against these students.
            QueryTerminateStudent = " Select Students.AdmissionNo, Students.Name, Students.CourseID, Students.DivisionID, Students.TerminationStatus" & vbCrLf _
                                  & " From Students" & vbCrLf _
                                  & " Where ( " & ConditionTerminateStudent & " And ((Students.TerminationStatus) = True))"
            ' Each row here is only a candidate; the probe in the chosen mode decides which
            ' candidates end up in AdmissionNo Not In (...).
            dtTemp = getDataTable(QueryTerminateStudent, conSchool)
            ' The column is added without a type, so it holds strings. The later assignments of 0
            ' and 1 and the comparison with 1 go through Visual Basic's implicit conversion.
            dtTemp.Columns.Add("IsMarkEntry")

        End If

        ' This filter names Courses, so every query that uses ConditionStudents joins Courses.
        If cboSection.SelectedValue <> -9999 Then
            ConditionStudents = ConditionStudents & " And Courses.SectionID = " & CLng(cboSection.SelectedValue)
        End If

        ' Course and division are applied here as well as to the terminated list, so both narrow
        ' the final report rows too.
        If cboCourse.SelectedValue <> -9999 Then
            ConditionStudents = ConditionStudents & " And Students.CourseID = " & CLng(cboCourse.SelectedValue)
        End If

        If CboDivison.SelectedValue <> -9999 Then
            ConditionStudents = ConditionStudents & " And Students.DivisionID = " & CLng(CboDivison.SelectedValue)
        End If

        ' With neither button checked, both genders are included.
        If rbnMale.Checked = True Then
            ' Gender is matched against the single-letter codes M and F; a student with any other
            ' stored value is left out whenever one of the two buttons is checked.
            ConditionStudents = ConditionStudents & " And Students.Gender ='M'"
        ElseIf rbnFemale.Checked = True Then
            ConditionStudents = ConditionStudents & " And Students.Gender ='F'"
        End If

        ' --------- Promotion Based Work
        If ChkPromotionBased.Enabled = True Then
            ' The promotion filter names USACourseSubjectAssessment, so every query that uses
            ' ConditionSubjects must join that table.
            If ChkPromotionBased.Checked = True Then ConditionSubjects = " USACourseSubjectAssessment.ConsiderPromotion = 'Y' "
        End If

        ' These three strings are nested subqueries for the assessment mode only: USASTUDENT lists
        ' trials with their summed maxima, TrailStudent pairs them with students, and TBL1 lists
        ' entered marks. The SQL alias TBL1 in the report queries names a different derived table,
        ' the per-student aggregate.
        Dim USASTUDENT, TBL1, TrailStudent As String
        ' The three report buttons are tested in order. If none is checked, no branch runs, dtRpt
        ' still holds what it held before this call, and the empty check further down reads that.
        If rbnAssess.Checked = True Then
            ' Only trials of the part whose id is gcnstPart1Id are counted. The filter sits inside
            ' the aggregate's WHERE, so rows of other parts never reach Score or Perc.
            Condition = Condition & " And USATRAIL_STUDENT.PartId = " & gcnstPart1Id

            ' Here -99999, not -9999, is the term value that skips the filter.
            If cboTerm.SelectedValue <> -99999 Then
                Condition = Condition & " And USATRAIL_STUDENT.TermId = " & CLng(cboTerm.SelectedValue)
            End If

            If cboSubject.SelectedValue <> -9999 Then
                Condition = Condition & " And USATRAIL_STUDENT.CourseSubjectId = " & CLng(cboSubject.SelectedValue)
            End If
            ' In this mode the assessment-type combo filters on TrialId; in the periodic mode the
            ' same combo filters on PeriodicAssessmentId, so its ids are read against different
            ' tables depending on the mode.
            If CboAssessType.SelectedValue <> -9999 Then
                Condition = Condition & " And USATRAIL_STUDENT.TrialId = " & CLng(CboAssessType.SelectedValue)
            End If
            ' With no subject chosen and subject-wise off, constant subject columns keep the names
            ' the outer SELECT reads. They also let each group collapse to one row per student,
            ' trial, term and part. FiledSub is the matching GROUP BY list.
            If chkSubjectwise.Checked = False And cboSubject.SelectedValue = -9999 Then
                FiledQuery = "0 As CourseSubjectId  ,'' as SubjectName, '' as ShortName, 0 as SlOrder"
                FiledSub = " 0,'' , '' "
            Else
                ' The subject columns come straight from the TrailStudent rows, which carry them
                ' over from USASTUDENT.
                FiledQuery = " USATRAIL_STUDENT.CourseSubjectId, USATRAIL_STUDENT.SubjectName, USATRAIL_STUDENT.ShortName, USATRAIL_STUDENT.SlOrder"
                ' The subject column list carries no aliases, so the same text is valid as the
                ' GROUP BY list.
                FiledSub = FiledQuery
            End If

            ' MaxMark is summed per trial. ConsiderPromotion is grouped on because
            ' ConditionSubjects may filter by it.
            USASTUDENT = "SELECT USACourseSubjectTrial.CourseSubjectTrialId, Courses.CourseID, USACoursePart.PartId, USASubjectMaster.SubjectName, USACourseSubject.CourseSubjectId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, Sum(USACourseSubjectTrial.MaxMark) AS MaxMark, USACourseSubjectTrial.TrialId, USASubjectMaster.ShortName, USACourseSubject.SlOrder , USACourseSubjectAssessment.ConsiderPromotion" & vbCrLf _
              & "FROM USASubjectMaster INNER JOIN ((((Courses INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf _
              & "WHERE " & ConditionSubjects & vbCrLf _
              & "GROUP BY USACourseSubjectTrial.CourseSubjectTrialId, Courses.CourseID, USACoursePart.PartId, USASubjectMaster.SubjectName, USACourseSubject.CourseSubjectId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USASubjectMaster.ShortName, USACourseSubject.SlOrder, USACourseSubjectAssessment.ConsiderPromotion"

            ' One row per mark entered, for each admission number and trial.
            TBL1 = "Select USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, USACourseSubjectTrial.TrialId, USATrialMarkEntryDet.Mark" & vbCrLf _
                  & "FROM (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId"

            ' Pairs every student with every trial of the student's course. The left join to the
            ' marks then still yields a row, with a null Mark, for a trial not yet marked.
            TrailStudent = "Select Students.AdmissionNo, TrailMark.CourseSubjectTrialId, TrailMark.CourseID, TrailMark.PartId, TrailMark.SubjectName, TrailMark.CourseSubjectId, TrailMark.CourseSubjectAssessmentId, TrailMark.TermId, TrailMark.MaxMark, TrailMark.TrialId, TrailMark.ShortName, TrailMark.SlOrder" & vbCrLf _
                  & "FROM Students INNER JOIN (" & USASTUDENT & ") As TrailMark ON Students.CourseID = TrailMark.CourseID"


            ' In overall mode each trial's mark is turned into a fraction of its own MaxMark and
            ' scaled by ch, so trials with different maxima weigh the same. With ch = 10 and marks
            ' 18/20 and 30/50: Score = (0.9 + 0.6) * 10 = 15, TotalScore = 2 * 10 = 20, Perc = 15
            ' / 20 * 100 = 75.
            If cboSubject.SelectedValue = -9999 And chkSubjectwise.Checked = False Then

                ' ch is the factor each trial fraction is scaled by. It is read from conReg each
                ' time this branch runs, so a changed setting applies on the next call, and it is
                ' local to this branch.
                Dim ch As Double
                ' ch is written into the SQL text as a number, so every query that uses it depends
                ' on its string form.
                ch = getParams("UASASSESSMENTCONVERTIONMARK", conReg)
                ' The probe runs only when terminated students were loaded; otherwise AvoidAdmnNo
                ' keeps the empty value set at the start of the method and no Not In clause is
                ' added.
                If dtTemp.Rows.Count > 0 Then
                    ' DTAllDet receives the probe rows and DtNewTemp the terminated students
                    ' chosen for exclusion.
                    Dim DTAllDet, DtNewTemp As DataTable
                    DtNewTemp = New DataTable
                    ' Clone gives DtNewTemp the columns of dtTemp, IsMarkEntry included, with no
                    ' rows; the empty table created on the line before is discarded.
                    DtNewTemp = dtTemp.Clone
                    ' This probe has the same shape as the report query but keeps only students
                    ' whose Score is null. That means no mark matched any of their trial rows (Sum
                    ' over only null marks is null), or they have no trial row left under
                    ' Condition. Its result decides which terminated students are left out.
                    query = "Select Students.AdmissionNo, Students.AdmissionNoActual, Students.Name, Students.GName, Students.ClassNo, Students.CourseID, Courses.Description As Course, Students.DivisionID, Divisions.Description As Division, TBL1.TrialId ,TBL1.TermId,TBL1.Score,TBL1.TotalMaxMark ,Format(TBL1.Perc,0) As Perc,TBL1.CourseSubjectId,TBL1.SubjectName, TBL1.ShortName,TBL1.SlOrder,TBL1.TotalScore" & vbCrLf _
                          & "From Divisions INNER Join (Courses INNER Join (Students" & vbCrLf _
                          & "Left Join       " & vbCrLf _
                          & "(SELECT Students.AdmissionNo, Round((Sum([MarkEntry].[Mark]/[USATRAIL_STUDENT].[MaxMark]))* " & ch & ",2) AS Score, Sum(USATRAIL_STUDENT.MaxMark) AS TotalMaxMark, ((Round((Sum([MarkEntry].[Mark]/[USATRAIL_STUDENT].[MaxMark]))*" & ch & ",2))/(Count(USATRAIL_STUDENT.CourseSubjectTrialId)*" & ch & "))*100 AS Perc,Count(USATRAIL_STUDENT.CourseSubjectTrialId)*" & ch & " AS TotalScore, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledQuery & vbCrLf _
                          & "                    FROM (" & TrailStudent & ") As USATRAIL_STUDENT LEFT JOIN (" & TBL1 & ") As MarkEntry ON (USATRAIL_STUDENT.CourseSubjectTrialId = MarkEntry.CourseSubjectTrialId) AND (USATRAIL_STUDENT.AdmissionNo = MarkEntry.AdmissionNo)" & vbCrLf _
                          & "                    WHERE " & Condition & vbCrLf _
                          & "                    GROUP BY Students.AdmissionNo, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledSub & vbCrLf _
                          & "                 ) TBL1       " & vbCrLf _
                          & "                 On Students.AdmissionNo = TBL1.AdmissionNo) ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) And (Divisions.DivisionId = Students.DivisionId)" & vbCrLf _
                          & "                  WHERE " & ConditionStudents & " AND ((TBL1.Score) Is Null) ORDER BY Students.CourseID, Students.DivisionID, Students.classNo, TBL1.SlOrder"

                    ' DTAllDet holds one row per student and result group whose Score is null.
                    ' Only its AdmissionNo column is read, through DataTable.Select, in the loop
                    ' that follows.
                    DTAllDet = getDataTable(query, conSchool)

                    ' Cleared again right before the list is built, so this pass alone decides its
                    ' content.
                    AvoidAdmnNo = ""
                    ' When the probe finds students without marks, only the terminated students
                    ' among them are excluded. When it finds none, every terminated student of the
                    ' chosen course and division is excluded.
                    If DTAllDet.Rows.Count > 0 Then
                        ' Each terminated student is first marked 0 and then 1 if any probe row
                        ' has the same admission number. Example: terminated 101 and 102, probe
                        ' rows for 102 and 205: only 102 is marked 1 and copied, and 205 is
                        ' ignored because it is not in dtTemp.
                        For i = 0 To dtTemp.Rows.Count - 1
                            dtTemp.Rows(i)("IsMarkEntry") = 0
                            ' AdmissionNo goes into this filter unquoted, and into the Not In list
                            ' below, so it has to be numeric.
                            If DTAllDet.Select("AdmissionNo = " & dtTemp.Rows(i)("AdmissionNo")).Length > 0 Then
                                dtTemp.Rows(i)("IsMarkEntry") = 1
                                Dim row As DataRow = dtTemp.Rows(i)
                                ' ImportRow copies the row with its current values, so the copy
                                ' already carries the IsMarkEntry value of 1 set just above.
                                DtNewTemp.ImportRow(row)
                            End If
                        Next
                    Else
                        ' Example: terminated students 101 and 102 with an empty probe are both
                        ' marked 1 and copied, so AvoidAdmnNo becomes 101,102.
                        For i = 0 To dtTemp.Rows.Count - 1
                            dtTemp.Rows(i)("IsMarkEntry") = 1
                            Dim row As DataRow = dtTemp.Rows(i)
                            DtNewTemp.ImportRow(row)
                        Next

                    End If
                    ' With no rows copied, the loop is skipped and AvoidAdmnNo stays empty.
                    If DtNewTemp.Rows.Count > 0 Then
                        For i = 0 To DtNewTemp.Rows.Count - 1
                            If DtNewTemp.Rows(i)("IsMarkEntry") = 1 Then
                                ' Every row in DtNewTemp was imported after IsMarkEntry was set to
                                ' 1, so this test always passes. The separator rule therefore
                                ' gives a list with no trailing comma: admission numbers 101, 102
                                ' and 105 give "101,102,105".
                                AvoidAdmnNo = AvoidAdmnNo & DtNewTemp.Rows(i)("AdmissionNo").ToString
                                AvoidAdmnNo &= If(i < DtNewTemp.Rows.Count - 1, ",", String.Empty)
                            End If


                        Next


                    End If

                End If

                ' This is appended after the probe has run, so the probe itself still sees the
                ' terminated students it has to test.
                If AvoidAdmnNo <> "" Then
                    ConditionStudents = ConditionStudents & " And ((Students.AdmissionNo) Not In (" & AvoidAdmnNo & ")) "
                End If


                ' Returns CourseOrder and DivisionOrder as well, and orders by them, so the grid
                ' follows course and division order rather than ids.
                query = "Select Students.AdmissionNo, Students.AdmissionNoActual, Students.Name, Students.GName, Students.ClassNo, Students.CourseID, Courses.Description As Course, Students.DivisionID, Divisions.Description As Division, TBL1.TrialId ,TBL1.TermId,TBL1.Score,TBL1.TotalMaxMark ,Format(TBL1.Perc,0) As Perc,TBL1.CourseSubjectId,TBL1.SubjectName, TBL1.ShortName,TBL1.SlOrder,TBL1.TotalScore , Divisions.SlOrder as DivisionOrder, Courses.CourseOrder" & vbCrLf _
                      & "From Divisions INNER Join (Courses INNER Join (Students" & vbCrLf _
                      & "Left Join       " & vbCrLf _
                      & "(SELECT Students.AdmissionNo, Round((Sum([MarkEntry].[Mark]/[USATRAIL_STUDENT].[MaxMark]))* " & ch & ",2) AS Score, Sum(USATRAIL_STUDENT.MaxMark) AS TotalMaxMark, ((Round((Sum([MarkEntry].[Mark]/[USATRAIL_STUDENT].[MaxMark]))*" & ch & ",2))/(Count(USATRAIL_STUDENT.CourseSubjectTrialId)*" & ch & "))*100 AS Perc,Count(USATRAIL_STUDENT.CourseSubjectTrialId)*" & ch & " AS TotalScore, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledQuery & vbCrLf _
                      & "                    FROM (" & TrailStudent & ") As USATRAIL_STUDENT LEFT JOIN (" & TBL1 & ") As MarkEntry ON (USATRAIL_STUDENT.CourseSubjectTrialId = MarkEntry.CourseSubjectTrialId) AND (USATRAIL_STUDENT.AdmissionNo = MarkEntry.AdmissionNo)" & vbCrLf _
                      & "                    WHERE " & Condition & vbCrLf _
                      & "                    GROUP BY Students.AdmissionNo, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledSub & vbCrLf _
                      & "                ) TBL1       " & vbCrLf _
                      & "                On Students.AdmissionNo = TBL1.AdmissionNo) ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) And (Divisions.DivisionId = Students.DivisionId)" & vbCrLf _
                      & "                WHERE " & ConditionStudents & vbCrLf _
                      & "                ORDER BY  Courses.CourseOrder, Divisions.SlOrder, Students.classNo, TBL1.SlOrder"

            Else
                ' Subject-wise or single-subject mode uses raw marks. For example, 18/20 and 30/50
                ' give Score 48, TotalMaxMark 70 and Perc Round(48 / 70 * 100, 2) = 68.57.
                ' TotalScore repeats TotalMaxMark.
                If dtTemp.Rows.Count > 0 Then
                    ' Same probe-and-exclude sequence as the overall branch, with raw-mark sums in
                    ' place of scaled fractions. Score is still null only when no mark matched, so
                    ' both branches test the same condition.
                    Dim DTAllDet, DtNewTemp As DataTable
                    DtNewTemp = New DataTable
                    DtNewTemp = dtTemp.Clone
                    ' Students are left-joined to the aggregate, so a student with no trial row
                    ' under Condition has a null Score, just like one whose trial rows all lack
                    ' marks. Either kind is picked up by the Is Null test here.
                    query = "Select Students.AdmissionNo, Students.AdmissionNoActual, Students.Name, Students.GName, Students.ClassNo, Students.CourseID, Courses.Description As Course, Students.DivisionID, Divisions.Description As Division, TBL1.TrialId ,TBL1.TermId,TBL1.Score,TBL1.TotalMaxMark ,Format(TBL1.Perc,0) As Perc,TBL1.CourseSubjectId,TBL1.SubjectName, TBL1.ShortName,TBL1.SlOrder,TBL1.TotalMaxMark AS TotalScore" & vbCrLf _
                      & "                    From Divisions INNER Join (Courses INNER Join (Students" & vbCrLf _
                      & "                    Left Join       " & vbCrLf _
                      & "                    (SELECT Students.AdmissionNo, Sum(MarkEntry.Mark) AS Score, Sum(USATRAIL_STUDENT.MaxMark) AS TotalMaxMark, Round((Sum([MarkEntry].[Mark])/Sum([USATRAIL_STUDENT].[MaxMark]))*100,2) AS Perc, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledQuery & vbCrLf _
                      & "                        FROM (" & TrailStudent & ") As USATRAIL_STUDENT LEFT JOIN (" & TBL1 & ") As MarkEntry ON (USATRAIL_STUDENT.CourseSubjectTrialId = MarkEntry.CourseSubjectTrialId) AND (USATRAIL_STUDENT.AdmissionNo = MarkEntry.AdmissionNo)" & vbCrLf _
                      & "                        WHERE " & Condition & vbCrLf _
                      & "                        GROUP BY Students.AdmissionNo, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledSub & vbCrLf _
                      & "                    ) TBL1       " & vbCrLf _
                      & "                    On Students.AdmissionNo = TBL1.AdmissionNo) ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) And (Divisions.DivisionId = Students.DivisionId)" & vbCrLf _
                      & "                    WHERE " & ConditionStudents & " AND ((TBL1.Score) Is Null)" & vbCrLf _
                      & "                    ORDER BY Students.CourseID, Students.DivisionID, Students.classNo, TBL1.SlOrder"

                    ' Rows of DTAllDet are matched to dtTemp by admission number only; several
                    ' probe rows for one student count as a single match.
                    DTAllDet = getDataTable(query, conSchool)

                    ' Cleared once more right before the list for this mode is built.
                    AvoidAdmnNo = ""
                    ' A non-empty probe limits the exclusion to the terminated students found in
                    ' it; an empty one leads to the Else part, where every terminated student is
                    ' copied.
                    If DTAllDet.Rows.Count > 0 Then
                        For i = 0 To dtTemp.Rows.Count - 1
                            dtTemp.Rows(i)("IsMarkEntry") = 0
                            ' The filter text is built from the dtTemp cell, so the admission
                            ' number is written unquoted into the DataTable filter expression.
                            If DTAllDet.Select("AdmissionNo = " & dtTemp.Rows(i)("AdmissionNo")).Length > 0 Then
                                dtTemp.Rows(i)("IsMarkEntry") = 1
                                Dim row As DataRow = dtTemp.Rows(i)
                                DtNewTemp.ImportRow(row)
                            End If
                        Next
                    Else
                        For i = 0 To dtTemp.Rows.Count - 1
                            dtTemp.Rows(i)("IsMarkEntry") = 1
                            Dim row As DataRow = dtTemp.Rows(i)
                            DtNewTemp.ImportRow(row)
                        Next

                    End If
                    If DtNewTemp.Rows.Count > 0 Then
                        For i = 0 To DtNewTemp.Rows.Count - 1
                            If DtNewTemp.Rows(i)("IsMarkEntry") = 1 Then
                                AvoidAdmnNo = AvoidAdmnNo & DtNewTemp.Rows(i)("AdmissionNo").ToString
                                ' The comma goes after every entry but the last one: three copied
                                ' rows give two commas.
                                AvoidAdmnNo &= If(i < DtNewTemp.Rows.Count - 1, ",", String.Empty)
                            End If


                        Next


                    End If

                End If

                If AvoidAdmnNo <> "" Then
                    ConditionStudents = ConditionStudents & " And ((Students.AdmissionNo) Not In (" & AvoidAdmnNo & ")) "
                End If

                ' The report query adds Divisions.SlOrder as DivisionOrder and
                ' Courses.CourseOrder, which the probes do not return. Because Students is
                ' left-joined to the aggregate, students with no trial rows still appear, with a
                ' null Score.
                query = "Select Students.AdmissionNo, Students.AdmissionNoActual, Students.Name, Students.GName, Students.ClassNo, Students.CourseID, Courses.Description As Course, Students.DivisionID, Divisions.Description As Division, TBL1.TrialId ,TBL1.TermId,TBL1.Score,TBL1.TotalMaxMark ,Format(TBL1.Perc,0) As Perc,TBL1.CourseSubjectId,TBL1.SubjectName, TBL1.ShortName,TBL1.SlOrder,TBL1.TotalMaxMark AS TotalScore , Divisions.SlOrder as DivisionOrder, Courses.CourseOrder" & vbCrLf _
                      & "                    From Divisions INNER Join (Courses INNER Join (Students" & vbCrLf _
                      & "                    Left Join       " & vbCrLf _
                      & "                    (SELECT Students.AdmissionNo, Sum(MarkEntry.Mark) AS Score, Sum(USATRAIL_STUDENT.MaxMark) AS TotalMaxMark, Round((Sum([MarkEntry].[Mark])/Sum([USATRAIL_STUDENT].[MaxMark]))*100,2) AS Perc, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledQuery & vbCrLf _
                      & "                        FROM (" & TrailStudent & ") As USATRAIL_STUDENT LEFT JOIN (" & TBL1 & ") As MarkEntry ON (USATRAIL_STUDENT.CourseSubjectTrialId = MarkEntry.CourseSubjectTrialId) AND (USATRAIL_STUDENT.AdmissionNo = MarkEntry.AdmissionNo)" & vbCrLf _
                      & "                        WHERE " & Condition & vbCrLf _
                      & "                        GROUP BY Students.AdmissionNo, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledSub & vbCrLf _
                      & "                    ) TBL1       " & vbCrLf _
                      & "                    On Students.AdmissionNo = TBL1.AdmissionNo) ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) And (Divisions.DivisionId = Students.DivisionId)" & vbCrLf _
                      & "                    WHERE " & ConditionStudents & vbCrLf _
                      & "                    ORDER BY  Courses.CourseOrder, Divisions.SlOrder, Students.classNo, TBL1.SlOrder"

            End If

            ' dtRpt now holds the assessment report rows. In overall mode the block below replaces
            ' Score from dtStud; in subject-wise or single-subject mode the SQL values stay.
            dtRpt = getDataTable(query, conSchool)


            ' In Visual Basic, As New on a list of names gives each variable its own new table. So
            ' dtStud is an empty table when the overall query below does not run, and the recount
            ' after it is skipped.
            Dim dtStud, dtStudClone, dtSub As New DataTable
            Dim Dr2() As DataRow
            ' MaxMarkTotal sums one student's Score rows, despite its name; it is reset before and
            ' after each student.
            Dim MaxMarkTotal As Decimal = 0

            ' This query also groups by MarkEntry.Mark and keeps Score unrounded. Its rows are
            ' summed per student below to replace Score in dtRpt.
            If cboSubject.SelectedValue = -9999 And chkSubjectwise.Checked = False Then
                ' ch is read again because the earlier one was declared inside the previous If
                ' block and is out of scope here.
                Dim ch As Double = 0
                ch = getParams("UASASSESSMENTCONVERTIONMARK", conReg)

                ' Because MarkEntry.Mark is grouped on, trials with the same mark fall into one
                ' group whose Score sums their fractions. With ch = 10, marks 18/20 and 30/50 form
                ' two groups with Score 9 and 6, and the loop below adds them to 15.
                dtStud = getDataTable("Select Students.AdmissionNo, Students.AdmissionNoActual, Students.Name, Students.GName, Students.ClassNo, Students.CourseID, Courses.Description As Course, Students.DivisionID, Divisions.Description As Division, TBL1.TrialId ,TBL1.TermId,TBL1.Score,TBL1.TotalMaxMark ,Format(TBL1.Perc,0) As Perc,TBL1.CourseSubjectId,TBL1.SubjectName, TBL1.ShortName,TBL1.SlOrder,TBL1.TotalScore" & vbCrLf _
                                      & "From Divisions INNER Join (Courses INNER Join (Students" & vbCrLf _
                                      & "Left Join       " & vbCrLf _
                                      & "(SELECT Students.AdmissionNo,MarkEntry.Mark, ((Sum([MarkEntry].[Mark]/[USATRAIL_STUDENT].[MaxMark]))* " & ch & ") AS Score, Sum(USATRAIL_STUDENT.MaxMark) AS TotalMaxMark, ((Round((Sum([MarkEntry].[Mark]/[USATRAIL_STUDENT].[MaxMark]))*" & ch & ",2))/(Count(USATRAIL_STUDENT.CourseSubjectTrialId)*" & ch & "))*100 AS Perc,Count(USATRAIL_STUDENT.CourseSubjectTrialId)*" & ch & " AS TotalScore, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledQuery & vbCrLf _
                                      & "                    FROM (" & TrailStudent & ") As USATRAIL_STUDENT LEFT JOIN (" & TBL1 & ") As MarkEntry ON (USATRAIL_STUDENT.CourseSubjectTrialId = MarkEntry.CourseSubjectTrialId) AND (USATRAIL_STUDENT.AdmissionNo = MarkEntry.AdmissionNo)" & vbCrLf _
                                      & "                    WHERE " & Condition & vbCrLf _
                                      & "                    GROUP BY Students.AdmissionNo,MarkEntry.Mark, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.TermId,  USATRAIL_STUDENT.PartId, " & FiledSub & vbCrLf _
                                      & "                ) TBL1       " & vbCrLf _
                                      & "                On Students.AdmissionNo = TBL1.AdmissionNo) ON Courses.CourseID = Students.CourseID) ON (Divisions.DivisionID = Students.DivisionID) And (Divisions.DivisionId = Students.DivisionId)" & vbCrLf _
                                      & "                WHERE " & ConditionStudents & vbCrLf _
                                      & "                ORDER BY Students.CourseID, Students.DivisionID, Students.classNo, TBL1.SlOrder", conSchool)

            End If


            ' dtStud has rows whenever the overall query found any student, since students without
            ' marks still come back through the left join.
            If dtStud.Rows.Count > 0 Then
                ' ToTable with distinct = True keeps each admission number once, in order of first
                ' appearance in dtRpt; with no sort set on the view that is dtRpt's own row order.
                ' Rows 101, 102, 101 give 101, 102.
                dtStudClone = dtRpt.DefaultView.ToTable(True, "AdmissionNo")

                ' A second ToTable copies the distinct table once more; its rows and order are
                ' unchanged.
                dtStudClone = dtStudClone.DefaultView.ToTable()
                If dtStudClone.Rows.Count > 0 Then
                    For i = 0 To dtStudClone.Rows.Count - 1
                        ' AdmissionNo goes into the filter unquoted, so it must be numeric.
                        Dr2 = dtStud.Select("AdmissionNo=" & dtStudClone.Rows(i)("AdmissionNo"))
                        ' An admission number that dtStud lacks leaves the matching dtRpt row as
                        ' the SQL produced it.
                        If Dr2.Count > 0 Then
                            ' Dr2 holds at least one row here, which CopyToDataTable needs.
                            dtSub = Dr2.CopyToDataTable
                            MaxMarkTotal = 0
                            For j = 0 To dtSub.Rows.Count - 1
                                ' Null Scores, from groups without a mark, add nothing. Each
                                ' non-null Score passes through getTwoDecimals before it is added,
                                ' so the total is built from those returned values.
                                If IsDBNull(dtSub.Rows(j)("Score")) = False Then
                                    MaxMarkTotal = MaxMarkTotal + getTwoDecimals(dtSub.Rows(j)("Score"))
                                End If
                            Next
                            ' dtRpt.Rows(i) is addressed by the position of the i-th distinct
                            ' admission number. The two line up only while dtRpt holds one row per
                            ' student, in the same order as that distinct list. Only Score is
                            ' replaced here; Perc keeps the value the SQL produced.
                            If IsDBNull(dtRpt.Rows(i)("Score")) = False Then
                                dtRpt.Rows(i)("Score") = MaxMarkTotal
                            Else
                                ' A student with no mark keeps a null Score and gets Perc 0, so
                                ' Percentage is numeric later.
                                dtRpt.Rows(i)("Perc") = 0
                            End If
                        End If
                        ' Reset after each student as well, so the next student always starts from
                        ' 0.
                        MaxMarkTotal = 0
                    Next
                End If
            End If

        ElseIf rbnPeriAssess.Checked = True Then

            ' The periodic filters name usastudents, an alias that exists only inside the
            ' aggregate subquery, so Condition is spliced into that subquery's WHERE and not the
            ' outer one.
            If cboTerm.SelectedValue <> -99999 Then
                Condition = Condition & " And usastudents.TermId = " & CLng(cboTerm.SelectedValue)
            End If
            If cboSubject.SelectedValue <> -9999 Then
                Condition = Condition & " And usastudents.CourseSubjectId = " & CLng(cboSubject.SelectedValue)
            End If
            If CboAssessType.SelectedValue <> -9999 Then
                Condition = Condition & " And usastudents.PeriodicAssessmentId = " & CLng(CboAssessType.SelectedValue)
            End If

            ' With the subject columns made constant, each student gets one aggregate row per
            ' periodic assessment and term, covering all subjects together.
            If chkSubjectwise.Checked = False And cboSubject.SelectedValue = -9999 Then
                FiledQuery = "0 as CourseSubjectId  ,'' as SubjectName, '' as ShortName , 0 as SlOrder"
                FiledSub = " 0,'' , '', 0 "
            Else
                ' Here ShortName comes before SubjectName; the outer query reads A.SubjectName and
                ' A.ShortName by name, and FiledSub only groups, so the order does not change the
                ' result.
                FiledQuery = "usastudents.CourseSubjectId, USASubjectMaster.ShortName, USASubjectMaster.SubjectName, USACourseSubject.SlOrder"
                FiledSub = FiledQuery
            End If

            'Query Start
            Dim s_con_max_mark As String = "SELECT USACoursePeriodicAssessment.PeriodicAssessmentId, USACoursePeriodicAssessment.AssessmentId, USACoursePeriodicAssessment.CourseId, USACoursePeriodicAssessmentDet.ConvertScore, USACoursePeriodicAssessment.TermId" & vbCrLf _
                                       & "FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId" & vbCrLf _
                                       & "GROUP BY USACoursePeriodicAssessment.PeriodicAssessmentId, USACoursePeriodicAssessment.AssessmentId, USACoursePeriodicAssessment.CourseId, USACoursePeriodicAssessmentDet.ConvertScore, USACoursePeriodicAssessment.TermId"

            ' Gives each subject of a course the ConvertScore of each periodic assessment whose
            ' AssessmentId the subject uses, per term. The WHERE is the whole of
            ' ConditionSubjects, which may keep only promotion subjects through the joined
            ' USACourseSubjectAssessment.
            Dim s_con_max_mark_full As String = "Select USACoursePart.CourseId, USACourseSubject.CourseSubjectId, maxmark.AssessmentId, maxmark.ConvertScore, maxmark.TermId, maxmark.PeriodicAssessmentId" & vbCrLf _
                                              & "FROM (USACourseSubjectAssessment INNER JOIN (USACoursePart INNER JOIN (" & s_con_max_mark & ") as maxmark ON USACoursePart.CourseId = maxmark.CourseId) ON USACourseSubjectAssessment.AssessmentId = maxmark.AssessmentId) INNER JOIN USACourseSubject ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" & vbCrLf _
                                              & "WHERE " & ConditionSubjects & ""

            ' Pairs every student with every periodic assessment slot of the student's course, so
            ' a missing mark still leaves a row with a null mark after the left join.
            Dim s_con_s1_c1 As String = "SELECT Students.AdmissionNo, usacourse.CourseId, usacourse.CourseSubjectId, usacourse.AssessmentId, usacourse.ConvertScore, usacourse.TermId, usacourse.PeriodicAssessmentId" & vbCrLf _
                                      & "FROM Students INNER JOIN (" & s_con_max_mark_full & ") As usacourse ON Students.CourseID = usacourse.CourseId"

            ' Entered periodic marks per course, subject, student, assessment, periodic assessment
            ' and term. Mark is in the GROUP BY, so identical rows for the same slot collapse into
            ' one.
            Dim s_con_mark As String = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USAPeriodicAssessmentFinalMark.AdmissionNo, USAPeriodicAssessmentFinalMarkDet.Mark, USAPeriodicAssessmentFinalMarkDet.AssessmentId, USAPeriodicAssessmentFinal.PeriodicAssessmentId, USAPeriodicAssessmentFinal.TermId" & vbCrLf _
                                     & "FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId" & vbCrLf _
                                     & "GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USAPeriodicAssessmentFinalMark.AdmissionNo, USAPeriodicAssessmentFinalMarkDet.Mark, USAPeriodicAssessmentFinalMarkDet.AssessmentId, USAPeriodicAssessmentFinal.PeriodicAssessmentId, USAPeriodicAssessmentFinal.TermId"


            ' Exclusion pass for the periodic mode. The probe has the same joins and grouping as
            ' the report query built after it, but keeps only rows whose aggregate Score is null.
            If dtTemp.Rows.Count > 0 Then
                Dim DTAllDet, DtNewTemp As DataTable
                DtNewTemp = New DataTable
                DtNewTemp = dtTemp.Clone
                ' The INNER JOIN to USACoursePeriodicAssessment repeats each student once per
                ' periodic assessment of the course. The outer GROUP BY folds those repeats back,
                ' and students whose course has none drop out. Perc example: marks 8 and 15
                ' against ConvertScore 10 and 20 give Round(23 / 30 * 100, 2) = 76.67.
                query = "SELECT students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description AS Course, students.DivisionID, Divisions.Description AS Division, A.PeriodicAssessmentId, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0) AS Perc, A.SubjectName, A.ShortName, A.SlOrder,A.TotalMaxMark AS TotalScore" & vbCrLf _
                      & "FROM (Divisions INNER JOIN (Courses INNER JOIN (students " & vbCrLf _
                      & "LEFT JOIN (SELECT usastudents.AdmissionNo, usastudents.PeriodicAssessmentId, usastudents.TermId, Sum(mark.Mark) As Score, Sum(usastudents.ConvertScore) As TotalMaxMark, Round((Sum([mark].[Mark])/Sum([usastudents].[ConvertScore]))*100,2) As Perc, " & FiledQuery & vbCrLf _
                      & "                        FROM USASubjectMaster INNER JOIN (((" & s_con_s1_c1 & ") as usastudents LEFT Join (" & s_con_mark & ") as mark On (usastudents.TermId = mark.TermId) And (usastudents.AssessmentId = mark.AssessmentId) And (usastudents.CourseSubjectId = mark.CourseSubjectId) And (usastudents.AdmissionNo = mark.AdmissionNo)  And (usastudents.PeriodicAssessmentId = mark.PeriodicAssessmentId)) INNER Join USACourseSubject On usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf _
                      & "                        WHERE " & Condition & vbCrLf _
                      & "                        GROUP BY usastudents.AdmissionNo, usastudents.PeriodicAssessmentId, usastudents.TermId, " & FiledSub & vbCrLf _
                      & "                        )As A ON students.AdmissionNo = A.AdmissionNo) ON Courses.CourseID = students.CourseID) ON Divisions.DivisionId = students.DivisionId) INNER JOIN USACoursePeriodicAssessment ON Courses.CourseId = USACoursePeriodicAssessment.CourseId" & vbCrLf _
                      & "                     WHERE " & ConditionStudents & " AND ((A.Score) Is Null)" & vbCrLf _
                      & "                   GROUP BY students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description, students.DivisionID, Divisions.Description, A.PeriodicAssessmentId, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0), A.SubjectName, A.ShortName, A.SlOrder, students.classNo, Courses.SectionID" & vbCrLf _
                      & "                    ORDER BY students.CourseID, students.DivisionID, students.classNo"


                ' Each row of DTAllDet is a student, possibly repeated once per result group, for
                ' whom no periodic mark matched; only AdmissionNo is used from it.
                DTAllDet = getDataTable(query, conSchool)

                AvoidAdmnNo = ""
                If DTAllDet.Rows.Count > 0 Then
                    For i = 0 To dtTemp.Rows.Count - 1
                        dtTemp.Rows(i)("IsMarkEntry") = 0
                        ' Matching is by admission number alone, so a terminated student with one
                        ' null-Score group is left out of the whole report even if other groups
                        ' have marks.
                        If DTAllDet.Select("AdmissionNo = " & dtTemp.Rows(i)("AdmissionNo")).Length > 0 Then
                            dtTemp.Rows(i)("IsMarkEntry") = 1
                            Dim row As DataRow = dtTemp.Rows(i)
                            DtNewTemp.ImportRow(row)
                        End If
                    Next
                Else
                    For i = 0 To dtTemp.Rows.Count - 1
                        dtTemp.Rows(i)("IsMarkEntry") = 1
                        Dim row As DataRow = dtTemp.Rows(i)
                        DtNewTemp.ImportRow(row)
                    Next

                End If
                If DtNewTemp.Rows.Count > 0 Then
                    For i = 0 To DtNewTemp.Rows.Count - 1
                        If DtNewTemp.Rows(i)("IsMarkEntry") = 1 Then
                            AvoidAdmnNo = AvoidAdmnNo & DtNewTemp.Rows(i)("AdmissionNo").ToString
                            ' Example: copied rows 101 and 205 give AvoidAdmnNo 101,205.
                            AvoidAdmnNo &= If(i < DtNewTemp.Rows.Count - 1, ",", String.Empty)
                        End If


                    Next

                End If

            End If
            ' This check sits outside the terminated-student block, but AvoidAdmnNo can only be
            ' non-empty when that block ran, since it was cleared at the start of the method.
            If AvoidAdmnNo <> "" Then
                ConditionStudents = ConditionStudents & " And ((Students.AdmissionNo) Not In (" & AvoidAdmnNo & ")) "
            End If


            ' The same join and GROUP BY as the probe, so each student appears once per result
            ' group. Students whose course has no periodic assessment drop out here too.
            query = "SELECT students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description AS Course, students.DivisionID, Divisions.Description AS Division, A.PeriodicAssessmentId, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0) AS Perc, A.SubjectName, A.ShortName, A.SlOrder,A.TotalMaxMark AS TotalScore,  Courses.CourseOrder, Divisions.SlOrder as DivisionOrder" & vbCrLf _
                  & "FROM (Divisions INNER JOIN (Courses INNER JOIN (students " & vbCrLf _
                  & "LEFT JOIN (SELECT usastudents.AdmissionNo, usastudents.PeriodicAssessmentId, usastudents.TermId, Sum(mark.Mark) As Score, Sum(usastudents.ConvertScore) As TotalMaxMark, Round((Sum([mark].[Mark])/Sum([usastudents].[ConvertScore]))*100,2) As Perc, " & FiledQuery & vbCrLf _
                  & "                        FROM USASubjectMaster INNER JOIN (((" & s_con_s1_c1 & ") as usastudents LEFT Join (" & s_con_mark & ") as mark On (usastudents.TermId = mark.TermId) And (usastudents.AssessmentId = mark.AssessmentId) And (usastudents.CourseSubjectId = mark.CourseSubjectId) And (usastudents.AdmissionNo = mark.AdmissionNo)  And (usastudents.PeriodicAssessmentId = mark.PeriodicAssessmentId)) INNER Join USACourseSubject On usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf _
                  & "                        WHERE " & Condition & vbCrLf _
                  & "                        GROUP BY usastudents.AdmissionNo, usastudents.PeriodicAssessmentId, usastudents.TermId, " & FiledSub & vbCrLf _
                  & "                        )As A ON students.AdmissionNo = A.AdmissionNo) ON Courses.CourseID = students.CourseID) ON Divisions.DivisionId = students.DivisionId) INNER JOIN USACoursePeriodicAssessment ON Courses.CourseId = USACoursePeriodicAssessment.CourseId" & vbCrLf _
                  & "                    WHERE " & ConditionStudents & vbCrLf _
                  & "                    GROUP BY students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description, students.DivisionID, Divisions.Description, A.PeriodicAssessmentId, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0), A.SubjectName, A.ShortName, A.SlOrder, students.classNo, Courses.SectionID, Courses.CourseOrder, Divisions.SlOrder" & vbCrLf _
                  & "                   ORDER BY  Courses.CourseOrder, Divisions.SlOrder ,  students.classNo"


            ' dtRpt now holds the periodic report; the loop below rewrites each non-null Score
            ' through getTwoDecimals.
            dtRpt = getDataTable(query, conSchool)
            Dim score As Decimal = 0
            ' Every row is visited; Perc keeps the text Format produced unless Score is null.
            For i = 0 To dtRpt.Rows.Count - 1
                ' A row with no mark keeps a null Score and gets Perc 0.
                If IsDBNull(dtRpt.Rows(i)("Score")) = False Then

                    ' The value returned by getTwoDecimals replaces the stored Score, so the Score
                    ' total computed further down is taken from these values.
                    score = getTwoDecimals(dtRpt.Rows(i)("Score"))
                    dtRpt.Rows(i)("Score") = score
                Else
                    dtRpt.Rows(i)("Perc") = 0
                End If
                ' Reset per row; each row's value is taken from its own Score.
                score = 0

            Next


        ElseIf rbnTerm.Checked = True Then
            ' In the term report the term combo has two sentinel values. -9999 sends the report to
            ' the cross-term path below, where terms are summed in memory. -99999 keeps per-term
            ' rows but applies no term filter.
            If cboTerm.SelectedValue <> -9999 Then
                If cboTerm.SelectedValue <> -99999 Then
                    Condition = Condition & " And Term_usastudents.TermId = " & CLng(cboTerm.SelectedValue)
                End If
                ' The subject filter names Term_usastudents, the alias of the student-slot
                ' subquery inside the aggregate.
                If cboSubject.SelectedValue <> -9999 Then
                    Condition = Condition & " And Term_usastudents.CourseSubjectId = " & CLng(cboSubject.SelectedValue)
                End If

                ' Without subject-wise and with no subject chosen, each student gets one aggregate
                ' row per term.
                If chkSubjectwise.Checked = False And cboSubject.SelectedValue = -9999 Then
                    FiledQuery = "0 as CourseSubjectId  ,'' as SubjectName, '' as ShortName, 0 as SlOrder"
                    FiledSub = " 0,'' , '' ,0 "
                Else
                    ' Subject columns come from USACourseSubject and USASubjectMaster, which the
                    ' aggregate joins on the slot's CourseSubjectId.
                    FiledQuery = "USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubject.SlOrder"
                    FiledSub = FiledQuery
                End If

                ' The join to USACourseFinalSettingDet repeats rows. The GROUP BY keeps one per
                ' course subject assessment and term, so each Weightage is counted once.
                Dim term_s_con_max_mark As String = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalSetting.CourseSubjectAssessmentId, USACourseSubjectAssessment.Weightage, USACourseFinalSetting.TermId, USACourseSubjectAssessment.AssessmentId" & vbCrLf _
                                                    & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf _
                                                    & "WHERE " & ConditionSubjects & vbCrLf _
                                                    & "GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalSetting.CourseSubjectAssessmentId, USACourseSubjectAssessment.Weightage, USACourseFinalSetting.TermId, USACourseSubjectAssessment.AssessmentId"


                ' Joins the weighted assessments back to the subject's USACourseSubjectAssessment
                ' rows by AssessmentId, so ConditionSubjects is applied a second time at this
                ' level. The GROUP BY leaves one Weightage per course, subject, term and
                ' assessment.
                Dim term_s_con_max_mark_full As String = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, Term_maxmark.TermId, Term_maxmark.AssessmentId, Term_maxmark.Weightage" & vbCrLf _
                                                       & "FROM USACourseSubjectAssessment INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (" & term_s_con_max_mark & ") As Term_maxmark ON USACourseSubject.CourseSubjectId = Term_maxmark.CourseSubjectId) ON (USACoursePart.CoursePartId = USACourseSubject.CoursePartId) AND (USACoursePart.CourseId = Term_maxmark.CourseId)) ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USACourseSubjectAssessment.AssessmentId = Term_maxmark.AssessmentId)" & vbCrLf _
                                                       & "WHERE " & ConditionSubjects & vbCrLf _
                                                       & "GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, Term_maxmark.TermId, Term_maxmark.AssessmentId, Term_maxmark.Weightage"

                ' Pairs every student with every weighted assessment and term of the student's
                ' course, so an unmarked slot still counts its Weightage in TotalMaxMark.
                Dim term_s_con_s1_c1 As String = "SELECT Students.AdmissionNo, Term_usaCourse.CourseId, Term_usaCourse.CourseSubjectId, Term_usaCourse.AssessmentId, Term_usaCourse.Weightage, Term_usaCourse.TermId" & vbCrLf _
                                               & "            FROM Students INNER JOIN (" & term_s_con_max_mark_full & ") as Term_usaCourse ON Students.CourseID = Term_usaCourse.CourseId"

                ' Final assessment marks per student, subject, assessment and term, reached
                ' through USACourseFinalOverAll and USACourseFinalTerm; grouping on Mark collapses
                ' identical rows.
                Dim term_s_con_mark As String = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalAssessment.Mark, USACourseFinalAssessment.AssessmentId, USACourseFinalTerm.TermId" & vbCrLf _
                                              & "            FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" & vbCrLf _
                                              & "            GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalAssessment.Mark, USACourseFinalAssessment.AssessmentId, USACourseFinalTerm.TermId"

                ' Exclusion pass for the per-term report; it runs only when terminated students
                ' were loaded.
                If dtTemp.Rows.Count > 0 Then

                    Dim DTAllDet, DtNewTemp As DataTable
                    DtNewTemp = New DataTable
                    ' DtNewTemp starts empty with dtTemp's columns, IsMarkEntry included.
                    DtNewTemp = dtTemp.Clone
                    ' Perc is computed in SQL without rounding here; only the outer Format shapes
                    ' it.
                    query = "SELECT students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description AS Course, students.DivisionID, Divisions.Description AS Division, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0) AS Perc, A.SubjectName, A.ShortName, A.SlOrder,A.TotalMaxMark AS TotalScore" & vbCrLf _
                          & "FROM Divisions INNER JOIN (Courses INNER JOIN (students LEFT JOIN (" & vbCrLf _
                          & "            SELECT Term_usastudents.AdmissionNo, Term_usastudents.TermId, Sum(Term_mark.Mark) AS Score, Sum(Term_usastudents.Weightage) AS TotalMaxMark, (Sum([Term_mark].[Mark])/Sum([Term_usastudents].[Weightage]))*100 AS Perc, " & FiledQuery & vbCrLf _
                          & "            From USASubjectMaster INNER JOIN (((" & vbCrLf _
                          & "            " & term_s_con_s1_c1 & vbCrLf _
                          & "            ) As Term_usastudents LEFT JOIN (" & vbCrLf _
                          & "            " & term_s_con_mark & vbCrLf _
                          & "            ) As Term_mark On (Term_usastudents.AdmissionNo = Term_mark.AdmissionNo) And (Term_usastudents.CourseSubjectId = Term_mark.CourseSubjectId) And (Term_usastudents.AssessmentId = Term_mark.AssessmentId) And (Term_usastudents.TermId = Term_mark.TermId)) INNER JOIN USACourseSubject On Term_usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf _
                          & "            WHERE " & Condition & vbCrLf _
                          & "            GROUP BY Term_usastudents.AdmissionNo, Term_usastudents.TermId, " & FiledSub & vbCrLf _
                          & "            )As A  " & vbCrLf _
                          & "    ON students.AdmissionNo = A.AdmissionNo) ON Courses.CourseID = students.CourseID) ON Divisions.DivisionId = students.DivisionId" & vbCrLf _
                          & "  WHERE " & ConditionStudents & " AND ((A.Score) Is Null)" & vbCrLf _
                          & " GROUP BY students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description, students.DivisionID, Divisions.Description, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0), A.SubjectName, A.ShortName, A.SlOrder, students.classNo, Courses.SectionID" & vbCrLf _
                          & "    ORDER BY students.CourseID, students.DivisionID, students.classNo"

                    ' Students with any null-Score group in this probe are candidates; a
                    ' terminated student among them is left out of the whole report.
                    DTAllDet = getDataTable(query, conSchool)


                    AvoidAdmnNo = ""
                    If DTAllDet.Rows.Count > 0 Then
                        For i = 0 To dtTemp.Rows.Count - 1
                            dtTemp.Rows(i)("IsMarkEntry") = 0
                            If DTAllDet.Select("AdmissionNo = " & dtTemp.Rows(i)("AdmissionNo")).Length > 0 Then
                                dtTemp.Rows(i)("IsMarkEntry") = 1
                                Dim row As DataRow = dtTemp.Rows(i)
                                DtNewTemp.ImportRow(row)
                            End If
                        Next
                    Else
                        For i = 0 To dtTemp.Rows.Count - 1
                            dtTemp.Rows(i)("IsMarkEntry") = 1
                            Dim row As DataRow = dtTemp.Rows(i)
                            DtNewTemp.ImportRow(row)
                        Next

                    End If
                    ' Copied rows are joined with commas in the order they appear in dtTemp.
                    If DtNewTemp.Rows.Count > 0 Then
                        For i = 0 To DtNewTemp.Rows.Count - 1
                            If DtNewTemp.Rows(i)("IsMarkEntry") = 1 Then
                                AvoidAdmnNo = AvoidAdmnNo & DtNewTemp.Rows(i)("AdmissionNo").ToString
                                AvoidAdmnNo &= If(i < DtNewTemp.Rows.Count - 1, ",", String.Empty)
                            End If


                        Next

                    End If

                End If

                If AvoidAdmnNo <> "" Then
                    ConditionStudents = ConditionStudents & " And ((Students.AdmissionNo) Not In (" & AvoidAdmnNo & ")) "
                End If


                ' Missing marks still add their Weightage through the left join: Weightage 10 and
                ' 20 with only a mark of 8 entered give Score 8, TotalMaxMark 30 and Perc 8 / 30 *
                ' 100, about 26.67, before the outer Format.
                query = "SELECT students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description AS Course, students.DivisionID, Divisions.Description AS Division, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0) AS Perc, A.SubjectName, A.ShortName, A.SlOrder,A.TotalMaxMark AS TotalScore, Courses.CourseOrder, Divisions.SlOrder as DivisionOrder" & vbCrLf _
                      & "FROM Divisions INNER JOIN (Courses INNER JOIN (students LEFT JOIN (" & vbCrLf _
                      & "            SELECT Term_usastudents.AdmissionNo, Term_usastudents.TermId, Sum(Term_mark.Mark) AS Score, Sum(Term_usastudents.Weightage) AS TotalMaxMark, (Sum([Term_mark].[Mark])/Sum([Term_usastudents].[Weightage]))*100 AS Perc, " & FiledQuery & vbCrLf _
                      & "            From USASubjectMaster INNER JOIN (((" & vbCrLf _
                      & "            " & term_s_con_s1_c1 & vbCrLf _
                      & "            ) As Term_usastudents LEFT JOIN (" & vbCrLf _
                      & "            " & term_s_con_mark & vbCrLf _
                      & "            ) As Term_mark On (Term_usastudents.AdmissionNo = Term_mark.AdmissionNo) And (Term_usastudents.CourseSubjectId = Term_mark.CourseSubjectId) And (Term_usastudents.AssessmentId = Term_mark.AssessmentId) And (Term_usastudents.TermId = Term_mark.TermId)) INNER JOIN USACourseSubject On Term_usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf _
                      & "            WHERE " & Condition & vbCrLf _
                      & "            GROUP BY Term_usastudents.AdmissionNo, Term_usastudents.TermId, " & FiledSub & vbCrLf _
                      & "            )As A  " & vbCrLf _
                      & "    ON students.AdmissionNo = A.AdmissionNo) ON Courses.CourseID = students.CourseID) ON Divisions.DivisionId = students.DivisionId" & vbCrLf _
                      & "    WHERE " & ConditionStudents & vbCrLf _
                      & "    GROUP BY students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description, students.DivisionID, Divisions.Description, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0), A.SubjectName, A.ShortName, A.SlOrder, students.classNo, Courses.SectionID, Courses.CourseOrder, Divisions.SlOrder" & vbCrLf _
                      & "      ORDER BY  Courses.CourseOrder, Divisions.SlOrder,  students.classNo"

                ' dtRpt now holds the per-term rows; the overall recount below may replace their
                ' Score.
                dtRpt = getDataTable(query, conSchool)

                ' As New gives each name its own empty table. In subject-wise or single-subject
                ' mode dtStud stays empty, and the recount below is skipped.
                Dim dtStud, dtStudClone, dtSub As New DataTable
                Dim Dr2() As DataRow
                Dim MaxMarkTotal As Decimal = 0

                ' SubMark is grouped on, so a student has one row per distinct mark value. These
                ' rows are summed below to replace Score.
                If chkSubjectwise.Checked = False And cboSubject.SelectedValue = -9999 Then
                    ' Example: a student whose marks in one term are 8, 8 and 15 gets one row with
                    ' SubMark 8 and Score 16 and one with SubMark 15 and Score 15; the loop below
                    ' adds them back to 31.
                    dtStud = getDataTable("SELECT students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description AS Course, students.DivisionID, Divisions.Description AS Division, A.CourseSubjectId, A.TermId,A.SubMark,A.Score, A.TotalMaxMark, Format(A.Perc,0) AS Perc, A.SubjectName, A.ShortName, A.SlOrder,A.TotalMaxMark AS TotalScore" & vbCrLf _
                                          & "FROM Divisions INNER JOIN (Courses INNER JOIN (students LEFT JOIN (" & vbCrLf _
                                          & "            SELECT Term_usastudents.AdmissionNo, Term_usastudents.TermId,Term_mark.Mark AS SubMark,Sum(Term_mark.Mark) AS Score, Sum(Term_usastudents.Weightage) AS TotalMaxMark, (Sum([Term_mark].[Mark])/Sum([Term_usastudents].[Weightage]))*100 AS Perc, " & FiledQuery & vbCrLf _
                                          & "            From USASubjectMaster INNER JOIN (((" & vbCrLf _
                                          & "            " & term_s_con_s1_c1 & vbCrLf _
                                          & "            ) As Term_usastudents LEFT JOIN (" & vbCrLf _
                                          & "            " & term_s_con_mark & vbCrLf _
                                          & "            ) As Term_mark On (Term_usastudents.AdmissionNo = Term_mark.AdmissionNo) And (Term_usastudents.CourseSubjectId = Term_mark.CourseSubjectId) And (Term_usastudents.AssessmentId = Term_mark.AssessmentId) And (Term_usastudents.TermId = Term_mark.TermId)) INNER JOIN USACourseSubject On Term_usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf _
                                          & "            WHERE " & Condition & vbCrLf _
                                          & "            GROUP BY Term_usastudents.AdmissionNo, Term_mark.Mark ,Term_usastudents.TermId, " & FiledSub & vbCrLf _
                                          & "            )As A  " & vbCrLf _
                                          & "    ON students.AdmissionNo = A.AdmissionNo) ON Courses.CourseID = students.CourseID) ON Divisions.DivisionId = students.DivisionId" & vbCrLf _
                                          & "    WHERE " & ConditionStudents & vbCrLf _
                                          & "    GROUP BY students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description, students.DivisionID, Divisions.Description, A.CourseSubjectId, A.TermId, A.SubMark,A.Score, A.TotalMaxMark, Format(A.Perc,0), A.SubjectName, A.ShortName, A.SlOrder, students.classNo, Courses.SectionID" & vbCrLf _
                                          & "    ORDER BY students.CourseID, students.DivisionID, students.classNo", conSchool)
                End If

                ' dtStud has rows only in the overall mode, since the query above runs only then.
                If dtStud.Rows.Count > 0 Then
                    ' Distinct admission numbers of dtRpt in row order; position i in this list is
                    ' used to address dtRpt.Rows(i) below.
                    dtStudClone = dtRpt.DefaultView.ToTable(True, "AdmissionNo")

                    dtStudClone = dtStudClone.DefaultView.ToTable()
                    If dtStudClone.Rows.Count > 0 Then
                        For i = 0 To dtStudClone.Rows.Count - 1
                            ' The admission number is written unquoted into the filter; a student
                            ' with no dtStud row keeps the SQL Score.
                            Dr2 = dtStud.Select("AdmissionNo=" & dtStudClone.Rows(i)("AdmissionNo"))
                            If Dr2.Count > 0 Then
                                dtSub = Dr2.CopyToDataTable
                                MaxMarkTotal = 0
                                For j = 0 To dtSub.Rows.Count - 1
                                    If IsDBNull(dtSub.Rows(j)("Score")) = False Then
                                        ' Only non-null Scores are added, each through
                                        ' getTwoDecimals; a student whose rows are all null keeps
                                        ' a total of 0.
                                        MaxMarkTotal = MaxMarkTotal + getTwoDecimals(dtSub.Rows(j)("Score"))
                                    End If
                                Next
                                ' dtRpt.Rows(i) is addressed by the position of the i-th distinct
                                ' admission number, so the two line up only while dtRpt holds one
                                ' row per student in the same order. Perc keeps its SQL value;
                                ' only Score is replaced.
                                If IsDBNull(dtRpt.Rows(i)("Score")) = False Then
                                    ' Score becomes the sum over the SubMark groups, which adds
                                    ' back up to the student's term total.
                                    dtRpt.Rows(i)("Score") = MaxMarkTotal
                                Else
                                    ' A null Score stays null and Perc is set to 0, so the
                                    ' Percentage copy later finds a number.
                                    dtRpt.Rows(i)("Perc") = 0
                                End If
                            End If
                            MaxMarkTotal = 0
                        Next
                    End If
                End If

            Else


                ' Cross-term path: the term combo is -9999 here, and the totals per student or per
                ' student and subject are rebuilt in memory.
                Dim dtStud, dtStudClone, dtSub, dtSub2 As New DataTable
                ' Accumulators for one group of term rows, per student or per student and subject;
                ' they are reset before and after each group.
                Dim FinalTotalMark, FinalTotalMaxMark, FinalPerc As Decimal
                Dim Dr2() As DataRow
                ' The As New on the Dim already created these tables; these lines replace them
                ' with new empty ones before use.
                dtStud = New DataTable
                dtStudClone = New DataTable
                dtSub = New DataTable
                dtSub2 = New DataTable
                FinalTotalMark = 0
                FinalTotalMaxMark = 0
                FinalPerc = 0


                If cboTerm.SelectedValue <> -9999 Then
                    Condition = Condition & " And Term_usastudents.TermId = " & CLng(cboTerm.SelectedValue)
                End If
                ' The subject filter narrows the inner aggregate by
                ' Term_usastudents.CourseSubjectId.
                If cboSubject.SelectedValue <> -9999 Then
                    Condition = Condition & " And Term_usastudents.CourseSubjectId = " & CLng(cboSubject.SelectedValue)
                End If

                ' Without subject-wise and with no subject chosen, each student gets one aggregate
                ' row per term, which the per-student loop below sums.
                If chkSubjectwise.Checked = False And cboSubject.SelectedValue = -9999 Then
                    FiledQuery = "0 as CourseSubjectId  ,'' as SubjectName, '' as ShortName, 0 as SlOrder"
                    FiledSub = " 0,'' , '' ,0 "
                Else
                    FiledQuery = "USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubject.SlOrder"
                    FiledSub = FiledQuery
                End If

                ' Same text as the per-term branch's string of the same name; the two are separate
                ' locals, so a change to one does not reach the other.
                Dim term_s_con_max_mark As String = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalSetting.CourseSubjectAssessmentId, USACourseSubjectAssessment.Weightage, USACourseFinalSetting.TermId, USACourseSubjectAssessment.AssessmentId" & vbCrLf _
                                                    & "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf _
                                                    & "WHERE " & ConditionSubjects & vbCrLf _
                                                    & "GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalSetting.CourseSubjectAssessmentId, USACourseSubjectAssessment.Weightage, USACourseFinalSetting.TermId, USACourseSubjectAssessment.AssessmentId"

                Dim term_s_con_max_mark_full As String = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, Term_maxmark.TermId, Term_maxmark.AssessmentId, Term_maxmark.Weightage" & vbCrLf _
                                                       & "FROM USACourseSubjectAssessment INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (" & term_s_con_max_mark & ") As Term_maxmark ON USACourseSubject.CourseSubjectId = Term_maxmark.CourseSubjectId) ON (USACoursePart.CoursePartId = USACourseSubject.CoursePartId) AND (USACoursePart.CourseId = Term_maxmark.CourseId)) ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USACourseSubjectAssessment.AssessmentId = Term_maxmark.AssessmentId)" & vbCrLf _
                                                       & "WHERE " & ConditionSubjects & vbCrLf _
                                                       & "GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, Term_maxmark.TermId, Term_maxmark.AssessmentId, Term_maxmark.Weightage"

                Dim term_s_con_s1_c1 As String = "SELECT Students.AdmissionNo, Term_usaCourse.CourseId, Term_usaCourse.CourseSubjectId, Term_usaCourse.AssessmentId, Term_usaCourse.Weightage, Term_usaCourse.TermId" & vbCrLf _
                                               & "            FROM Students INNER JOIN (" & term_s_con_max_mark_full & ") as Term_usaCourse ON Students.CourseID = Term_usaCourse.CourseId"

                Dim term_s_con_mark As String = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalAssessment.Mark, USACourseFinalAssessment.AssessmentId, USACourseFinalTerm.TermId" & vbCrLf _
                                              & "            FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" & vbCrLf _
                                              & "            GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalAssessment.Mark, USACourseFinalAssessment.AssessmentId, USACourseFinalTerm.TermId"

                ' Exclusion pass for the cross-term report, with a probe of the same shape as the
                ' per-term one.
                If dtTemp.Rows.Count > 0 Then
                    Dim DTAllDet, DtNewTemp As DataTable
                    DtNewTemp = New DataTable
                    DtNewTemp = dtTemp.Clone
                    query = "SELECT students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description AS Course, students.DivisionID, Divisions.Description AS Division, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0) AS Perc, A.SubjectName, A.ShortName, A.SlOrder,A.TotalMaxMark AS TotalScore" & vbCrLf _
                          & "FROM Divisions INNER JOIN (Courses INNER JOIN (students LEFT JOIN (" & vbCrLf _
                          & "            SELECT Term_usastudents.AdmissionNo, Term_usastudents.TermId, Sum(Term_mark.Mark) AS Score, Sum(Term_usastudents.Weightage) AS TotalMaxMark, (Sum([Term_mark].[Mark])/Sum([Term_usastudents].[Weightage]))*100 AS Perc, " & FiledQuery & vbCrLf _
                          & "            From USASubjectMaster INNER JOIN (((" & vbCrLf _
                          & "            " & term_s_con_s1_c1 & vbCrLf _
                          & "            ) As Term_usastudents LEFT JOIN (" & vbCrLf _
                          & "            " & term_s_con_mark & vbCrLf _
                          & "            ) As Term_mark On (Term_usastudents.AdmissionNo = Term_mark.AdmissionNo) And (Term_usastudents.CourseSubjectId = Term_mark.CourseSubjectId) And (Term_usastudents.AssessmentId = Term_mark.AssessmentId) And (Term_usastudents.TermId = Term_mark.TermId)) INNER JOIN USACourseSubject On Term_usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf _
                          & "            WHERE " & Condition & vbCrLf _
                          & "            GROUP BY Term_usastudents.AdmissionNo, Term_usastudents.TermId, " & FiledSub & vbCrLf _
                          & "            )As A  " & vbCrLf _
                          & "    ON students.AdmissionNo = A.AdmissionNo) ON Courses.CourseID = students.CourseID) ON Divisions.DivisionId = students.DivisionId" & vbCrLf _
                          & "  WHERE " & ConditionStudents & " AND ((A.Score) Is Null)" & vbCrLf _
                          & " GROUP BY students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description, students.DivisionID, Divisions.Description, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0), A.SubjectName, A.ShortName, A.SlOrder, students.classNo, Courses.SectionID" & vbCrLf _
                          & "    ORDER BY students.CourseID, students.DivisionID, students.classNo"

                    ' A student with a null Score in any term, or in any subject and term when
                    ' subject-wise, appears in this probe.
                    DTAllDet = getDataTable(query, conSchool)


                    AvoidAdmnNo = ""
                    If DTAllDet.Rows.Count > 0 Then
                        For i = 0 To dtTemp.Rows.Count - 1
                            dtTemp.Rows(i)("IsMarkEntry") = 0
                            If DTAllDet.Select("AdmissionNo = " & dtTemp.Rows(i)("AdmissionNo")).Length > 0 Then
                                dtTemp.Rows(i)("IsMarkEntry") = 1
                                Dim row As DataRow = dtTemp.Rows(i)
                                DtNewTemp.ImportRow(row)
                            End If
                        Next
                    Else
                        For i = 0 To dtTemp.Rows.Count - 1
                            dtTemp.Rows(i)("IsMarkEntry") = 1
                            Dim row As DataRow = dtTemp.Rows(i)
                            DtNewTemp.ImportRow(row)
                        Next

                    End If
                    If DtNewTemp.Rows.Count > 0 Then
                        For i = 0 To DtNewTemp.Rows.Count - 1
                            If DtNewTemp.Rows(i)("IsMarkEntry") = 1 Then
                                AvoidAdmnNo = AvoidAdmnNo & DtNewTemp.Rows(i)("AdmissionNo").ToString
                                AvoidAdmnNo &= If(i < DtNewTemp.Rows.Count - 1, ",", String.Empty)
                            End If


                        Next

                    End If

                End If
                If AvoidAdmnNo <> "" Then
                    ConditionStudents = ConditionStudents & " And ((Students.AdmissionNo) Not In (" & AvoidAdmnNo & ")) "
                End If

                ' Returns one row per student and term, or per student, subject and term, each
                ' with that term's Score and weightage total; these are summed across terms below.
                query = "SELECT students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description AS Course, students.DivisionID, Divisions.Description AS Division, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0) AS Perc, A.SubjectName, A.ShortName, A.SlOrder,A.TotalMaxMark AS TotalScore, Courses.CourseOrder, Divisions.SlOrder as DivisionOrder" & vbCrLf _
                      & "FROM Divisions INNER JOIN (Courses INNER JOIN (students LEFT JOIN (" & vbCrLf _
                      & "            SELECT Term_usastudents.AdmissionNo, Term_usastudents.TermId, Sum(Term_mark.Mark) AS Score, Sum(Term_usastudents.Weightage) AS TotalMaxMark, (Sum([Term_mark].[Mark])/Sum([Term_usastudents].[Weightage]))*100 AS Perc, " & FiledQuery & vbCrLf _
                      & "            From USASubjectMaster INNER JOIN (((" & vbCrLf _
                      & "            " & term_s_con_s1_c1 & vbCrLf _
                      & "            ) As Term_usastudents LEFT JOIN (" & vbCrLf _
                      & "            " & term_s_con_mark & vbCrLf _
                      & "            ) As Term_mark On (Term_usastudents.AdmissionNo = Term_mark.AdmissionNo) And (Term_usastudents.CourseSubjectId = Term_mark.CourseSubjectId) And (Term_usastudents.AssessmentId = Term_mark.AssessmentId) And (Term_usastudents.TermId = Term_mark.TermId)) INNER JOIN USACourseSubject On Term_usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf _
                      & "            WHERE " & Condition & vbCrLf _
                      & "            GROUP BY Term_usastudents.AdmissionNo, Term_usastudents.TermId, " & FiledSub & vbCrLf _
                      & "            )As A  " & vbCrLf _
                      & "    ON students.AdmissionNo = A.AdmissionNo) ON Courses.CourseID = students.CourseID) ON Divisions.DivisionId = students.DivisionId" & vbCrLf _
                      & "    WHERE " & ConditionStudents & vbCrLf _
                      & "    GROUP BY students.AdmissionNo, students.AdmissionNoActual, students.Name, students.GName, students.ClassNo, students.CourseID, Courses.Description, students.DivisionID, Divisions.Description, A.CourseSubjectId, A.TermId, A.Score, A.TotalMaxMark, Format(A.Perc,0), A.SubjectName, A.ShortName, A.SlOrder, students.classNo, Courses.SectionID, Courses.CourseOrder, Divisions.SlOrder" & vbCrLf _
                      & "    ORDER BY Courses.CourseOrder, Divisions.SlOrder, students.classNo"

                ' This query returns one row per student per term, and per subject when
                ' subject-wise. dtRpt takes only the schema and is rebuilt below with the terms
                ' summed.
                dtStud = getDataTable(query, conSchool)
                ' Clone copies the column types too, so Perc keeps the type it had in dtStud and
                ' the Decimal FinalPerc written below is converted to that type.
                dtRpt = dtStud.Clone

                ' Without subject-wise the terms are summed per student; with it, per student and
                ' subject.
                If chkSubjectwise.Checked = False Then

                    ' With no rows at all, dtRpt stays an empty clone and the empty check further
                    ' down ends the method.
                    If dtStud.Rows.Count > 0 Then
                        ' Distinct admission numbers in dtStud's row order, which follows course
                        ' order, division order and class number.
                        dtStudClone = dtStud.DefaultView.ToTable(True, "AdmissionNo")
                        dtStudClone = dtStudClone.DefaultView.ToTable()
                        If dtStudClone.Rows.Count > 0 Then
                            For i = 0 To dtStudClone.Rows.Count - 1
                                Dr2 = dtStud.Select("AdmissionNo=" & dtStudClone.Rows(i)("AdmissionNo"))
                                If Dr2.Count > 0 Then
                                    dtSub = Dr2.CopyToDataTable
                                    FinalPerc = 0
                                    FinalTotalMark = 0
                                    FinalTotalMaxMark = 0
                                    For j = 0 To dtSub.Rows.Count - 1
                                        ' Score and TotalMaxMark are summed separately and each
                                        ' skips nulls, so a term without marks still adds its
                                        ' weightage: 45/50 and an unmarked term of weightage 50
                                        ' give 45 / 100 * 100 = 45.
                                        If IsDBNull(dtSub.Rows(j)("Score")) = False Then
                                            FinalTotalMark = FinalTotalMark + getTwoDecimals(dtSub.Rows(j)("Score"))
                                        End If
                                        If IsDBNull(dtSub.Rows(j)("TotalMaxMark")) = False Then
                                            FinalTotalMaxMark = FinalTotalMaxMark + getTwoDecimals(dtSub.Rows(j)("TotalMaxMark"))
                                        End If
                                    Next
                                    ' A zero total weightage leaves FinalPerc at 0 instead of
                                    ' dividing by zero.
                                    If FinalTotalMaxMark <> 0 Then
                                        ' For example, 45/50 in one term and 40/50 in another give
                                        ' FinalTotalMark 85, FinalTotalMaxMark 100 and 85 / 100 *
                                        ' 100 = 85 before ourRound.
                                        FinalPerc = (FinalTotalMark / FinalTotalMaxMark) * 100
                                        ' ourRound is applied to the percentage only after the
                                        ' division.
                                        FinalPerc = ourRound(FinalPerc)
                                    End If
                                    ' Each admission number in dtStudClone is taken from dtStud,
                                    ' so Dr2 always holds at least one row and exactly one row is
                                    ' imported for each i. That is why dtRpt.Rows(i) here is the
                                    ' row that was just imported. The first term's row supplies
                                    ' the name, class and other fixed fields.
                                    dtRpt.ImportRow(dtSub.Rows(0))
                                    ' A zero total leaves Score as imported from the first row and
                                    ' sets Perc to 0.
                                    If FinalTotalMark <> 0 Then
                                        ' getTwoDecimals is applied to the summed mark before it
                                        ' replaces the imported Score.
                                        dtRpt.Rows(i)("Score") = getTwoDecimals(FinalTotalMark)
                                        dtRpt.Rows(i)("Perc") = FinalPerc
                                    Else
                                        ' A zero total mark keeps the first term's Score and sets
                                        ' Perc to 0, even when the weightage total is not zero.
                                        dtRpt.Rows(i)("Perc") = 0
                                    End If
                                    ' Both weightage columns get the summed total, so TotalScore
                                    ' repeats TotalMaxMark as it does in the SQL.
                                    dtRpt.Rows(i)("TotalMaxMark") = FinalTotalMaxMark
                                    dtRpt.Rows(i)("TotalScore") = FinalTotalMaxMark
                                    ' TermId 0 marks a row that combines all terms.
                                    dtRpt.Rows(i)("TermId") = 0
                                End If
                                FinalTotalMark = 0
                                FinalTotalMaxMark = 0
                                FinalPerc = 0
                            Next
                        End If
                    End If


                Else

                    If dtStud.Rows.Count > 0 Then

                        ' Students in first-appearance order; each is paired with each subject
                        ' below.
                        dtStudClone = dtStud.DefaultView.ToTable(True, "AdmissionNo")
                        dtStudClone = dtStudClone.DefaultView.ToTable()

                        ' Distinct subject ids in the order they first appear in dtStud, not in
                        ' subject SlOrder.
                        dtSub = dtStud.DefaultView.ToTable(True, "CourseSubjectId")
                        dtSub = dtSub.DefaultView.ToTable()
                        ' A student with no joined result carries a null CourseSubjectId. Dropping
                        ' those rows keeps every subject filter below on a real id, and such
                        ' students get no row in this mode.
                        Dim dtSubtemp() As DataRow = dtSub.Select("CourseSubjectId is not null")

                        If dtSubtemp.Count > 0 Then
                            ' Only rows with a real CourseSubjectId are kept.
                            dtSub = dtSubtemp.CopyToDataTable
                        Else
                            ' CopyToDataTable throws on an empty sequence, so when nothing matches
                            ' the table is cleared instead.
                            dtSub.Clear()
                        End If

                        Dim Ind As Integer = 0
                        ' Both lists must be non-empty; when every subject id was null, no row is
                        ' built and dtRpt stays empty.
                        If dtStudClone.Rows.Count > 0 AndAlso dtSub.Rows.Count > 0 Then
                            ' Rows are produced student by student, and within each student in
                            ' dtSub's subject order.
                            For i = 0 To dtStudClone.Rows.Count - 1
                                For j = 0 To dtSub.Rows.Count - 1
                                    ' Both values are written unquoted into the filter, so both
                                    ' must be numeric. A pair with no rows, a subject the student
                                    ' has no result for, imports nothing and leaves Ind unchanged.
                                    Dr2 = dtStud.Select("AdmissionNo=" & dtStudClone.Rows(i)("AdmissionNo") & " And CourseSubjectId =" & dtSub.Rows(j)("CourseSubjectId"))
                                    If Dr2.Count > 0 Then
                                        dtSub2 = Dr2.CopyToDataTable
                                        FinalPerc = 0
                                        FinalTotalMark = 0
                                        FinalTotalMaxMark = 0
                                        ' Per subject, the terms are summed the same way as in the
                                        ' per-student loop: marks and weightages separately, nulls
                                        ' skipped.
                                        For k = 0 To dtSub2.Rows.Count - 1
                                            If IsDBNull(dtSub2.Rows(k)("Score")) = False Then
                                                FinalTotalMark = FinalTotalMark + getTwoDecimals(dtSub2.Rows(k)("Score"))
                                            End If
                                            If IsDBNull(dtSub2.Rows(k)("TotalMaxMark")) = False Then
                                                FinalTotalMaxMark = FinalTotalMaxMark + getTwoDecimals(dtSub2.Rows(k)("TotalMaxMark"))
                                            End If
                                        Next

                                        If FinalTotalMaxMark <> 0 Then
                                            FinalPerc = (FinalTotalMark / FinalTotalMaxMark) * 100
                                            ' Example: 18/20 in one term and 12/20 in another give
                                            ' 30 / 40 * 100 = 75 before ourRound.
                                            FinalPerc = ourRound(FinalPerc)
                                        End If
                                        ' Ind counts only the rows actually imported. A student
                                        ' can lack rows for some subjects in dtSub, so indexing by
                                        ' i or j would point at the wrong row.
                                        dtRpt.ImportRow(dtSub2.Rows(0))
                                        ' A zero total keeps the first term's imported Score and
                                        ' sets Perc to 0.
                                        If FinalTotalMark <> 0 Then
                                            dtRpt.Rows(Ind)("Score") = getTwoDecimals(FinalTotalMark)
                                            dtRpt.Rows(Ind)("Perc") = FinalPerc
                                        Else

                                            dtRpt.Rows(Ind)("Perc") = 0


                                        End If
                                        ' As in the per-student loop, both weightage columns get
                                        ' the summed total.
                                        dtRpt.Rows(Ind)("TotalMaxMark") = FinalTotalMaxMark
                                        dtRpt.Rows(Ind)("TotalScore") = FinalTotalMaxMark
                                        ' TermId 0 marks a row that combines all terms for one
                                        ' subject.
                                        dtRpt.Rows(Ind)("TermId") = 0
                                        ' Ind advances only after an import, so before each import
                                        ' it equals dtRpt.Rows.Count.
                                        Ind = Ind + 1
                                    End If
                                    FinalTotalMark = 0
                                    FinalTotalMaxMark = 0
                                    FinalPerc = 0
                                Next
                            Next
                        End If

                    End If

                End If

            End If


        End If


        ' An empty result resets the grid and ends here, before the headers and working columns
        ' are built.
        If dtRpt.Rows.Count = 0 Then
            ' ShowHeaders goes back to True only at the very end of a run that reaches the grid;
            ' this early exit leaves it False.
            ShowHeaders = False
            initGrid()
            refreshGrid()
            dtRpt.Clear()
            uMsgE("No Data For Specified Condition")


            Exit Sub

        End If


        ' All columns from the previous run go, the old checkbox column included, before a new one
        ' is inserted at index 0.
        dgvTrialMarkEntryRpt.Columns.Clear()

        'Insert CheckBox Column
        chkcol = New DataGridViewCheckBoxColumn()
        ' The checkbox column sits at index 0 and every later column index counts it. It is the
        ' only column left editable.
        dgvTrialMarkEntryRpt.Columns.Insert(0, chkcol)
        chkcol.HeaderText = ""
        udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, {0})
        dgvTrialMarkEntryRpt.Columns.Item(0).Visible = True

        dt.Select()
        ' myDataGrid is a second reference to dgvTrialMarkEntryRpt, used by the With block and by
        ' the row check at the end.
        Dim myDataGrid As DataGridView = dgvTrialMarkEntryRpt

        ' A separate filter for the header subject list. It mirrors the report filters but names
        ' base tables, since the derived-table aliases of the report queries do not exist in these
        ' queries.
        Dim conditionCombo As String = " 1 = 1 "
        ' Replaced with new empty lists on every run; both are filled only in the header block
        ' below.
        hashTable = New SortedList
        hashTableTerm = New SortedList
        If rbnAssess.Checked = True Then
            ' As in the assessment report, -99999 is the term value that skips this filter.
            If cboTerm.SelectedValue <> -99999 Then
                conditionCombo = conditionCombo & " And USACourseSubjectTrial.TermId = " & CLng(cboTerm.SelectedValue)
            End If
            If cboSubject.SelectedValue <> -9999 Then
                conditionCombo = conditionCombo & " And USACourseSubjectAssessment.CourseSubjectId = " & CLng(cboSubject.SelectedValue)
            End If
            If CboAssessType.SelectedValue <> -9999 Then
                conditionCombo = conditionCombo & " And USACourseSubjectTrial.TrialId = " & CLng(CboAssessType.SelectedValue)
            End If
            If cboCourse.SelectedValue <> -9999 Then
                ' The course filter applies to the subject list here, while in the report it was
                ' applied to Students.
                conditionCombo = conditionCombo & " And USACoursePart.CourseID = " & CLng(cboCourse.SelectedValue)
            End If
            If ChkPromotionBased.Enabled = True Then
                ' The promotion filter applies only while the box is enabled, the same rule
                ' ConditionSubjects follows in the report.
                If ChkPromotionBased.Checked = True Then conditionCombo = conditionCombo & " And USACourseSubjectAssessment.ConsiderPromotion = 'Y' "
            End If
            ' The header subject list is always drawn from PartId 1.
            conditionCombo = conditionCombo & " And USACoursePart.PartId = 1"

            ' MaxMark is summed over all trials of each subject matching the filters.
            query = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, sum( USACourseSubjectTrial.MaxMark) as MaxMark,USACourseSubject.SlOrder" & vbCrLf _
                    & "FROM USACoursePart INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & vbCrLf _
                    & "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf _
                    & "WHERE " & conditionCombo & vbCrLf _
                    & "GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,  USACourseSubject.SlOrder, USASubjectMaster.SubjectName" & vbCrLf _
                    & "ORDER BY USACourseSubject.SlOrder, USASubjectMaster.SubjectName"

        ElseIf rbnPeriAssess.Checked = True Then


            If cboTerm.SelectedValue <> -99999 Then
                conditionCombo = conditionCombo & " And USAPeriodicAssessmentFinal.TermId = " & CLng(cboTerm.SelectedValue)
            End If
            If cboSubject.SelectedValue <> -9999 Then
                conditionCombo = conditionCombo & " And USACourseSubject.CourseSubjectId = " & CLng(cboSubject.SelectedValue)
            End If
            If CboAssessType.SelectedValue <> -9999 Then
                conditionCombo = conditionCombo & " And USAPeriodicAssessmentFinal.PeriodicAssessmentId = " & CLng(CboAssessType.SelectedValue)
            End If
            If cboCourse.SelectedValue <> -9999 Then
                conditionCombo = conditionCombo & " And USACoursePart.CourseID = " & CLng(cboCourse.SelectedValue)
            End If
            If ChkPromotionBased.Enabled = True Then
                If ChkPromotionBased.Checked = True Then conditionCombo = conditionCombo & " And USACourseSubjectAssessment.ConsiderPromotion = 'Y' "
            End If
            conditionCombo = conditionCombo & " And USACoursePart.PartId = 1"

            ' Only subjects with recorded periodic marks appear, since every table is
            ' inner-joined; MaxMark is summed over the joined mark-detail rows.
            query = "SELECT USAPeriodicAssessmentFinal.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Sum(USAPeriodicAssessmentFinalMarkDet.MaxMark) AS MaxMark, USACourseSubject.SlOrder" & vbCrLf _
                     & "FROM ((USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & vbCrLf _
                     & "INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) " & vbCrLf _
                     & "INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & vbCrLf _
                     & "INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) " & vbCrLf _
                     & "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf _
                     & "WHERE " & conditionCombo & vbCrLf _
                     & "GROUP BY USAPeriodicAssessmentFinal.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubject.SlOrder" & vbCrLf _
                     & "ORDER BY USACourseSubject.SlOrder, USASubjectMaster.SubjectName"
        ElseIf rbnTerm.Checked = True Then

            ' In the term header query -9999, the cross-term choice, is the value that skips the
            ' term filter.
            If cboTerm.SelectedValue <> -9999 Then
                conditionCombo = conditionCombo & " And USACourseFinalTerm.TermId = " & CLng(cboTerm.SelectedValue)
            End If
            If cboSubject.SelectedValue <> -9999 Then
                conditionCombo = conditionCombo & " And USACourseSubject.CourseSubjectId = " & CLng(cboSubject.SelectedValue)
            End If
            If cboCourse.SelectedValue <> -9999 Then
                conditionCombo = conditionCombo & " And USACoursePart.CourseID = " & CLng(cboCourse.SelectedValue)
            End If
            conditionCombo = conditionCombo & " And USACoursePart.PartId = 1"
            If ChkPromotionBased.Enabled = True Then
                If ChkPromotionBased.Checked = True Then conditionCombo = conditionCombo & " And USACourseSubjectAssessment.ConsiderPromotion = 'Y' "
            End If

            ' TermId is part of the GROUP BY, so a subject appears once for each term that has
            ' final marks.
            query = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubject.SlOrder, USACourseFinalTerm.TermId" & vbCrLf _
                     & "FROM (USASubjectMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId)" & vbCrLf _
                     & "INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId)" & vbCrLf _
                     & "ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId)" & vbCrLf _
                     & "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId)" & vbCrLf _
                     & "INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId" & vbCrLf _
                     & "WHERE " & conditionCombo & vbCrLf _
                     & "GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubject.SlOrder, USACourseFinalTerm.TermId" & vbCrLf _
                     & "ORDER BY USACourseSubject.SlOrder, USASubjectMaster.ShortName"


        End If

        ' The header subject list is kept in dt; the column loops below read it, directly or
        ' through a distinct view.
        dt = getDataTable(query, conSchool)
        HeaderList.Clear()
        ' The order of these nine headers is the order of the fixed grid columns after the
        ' checkbox column; strCol below starts from their count.
        HeaderList.Add("Sl No.")
        HeaderList.Add("AdmissionId")
        HeaderList.Add("Admn No.")
        HeaderList.Add("Cl No.")
        HeaderList.Add("Name")
        HeaderList.Add("Guadian Name")
        HeaderList.Add("Division")
        HeaderList.Add("Subject")
        HeaderList.Add("Temp")

        ' ColumnWidth is read by grid column index in the loop below, where column 0 is the
        ' checkbox column. It therefore holds one entry more than HeaderList.
        ColumnWidth.Clear()
        ' Index 0 is the checkbox column's width. The zero widths, for AdmissionId, Guadian Name,
        ' Subject and Temp, become each column's MinimumWidth in the loop below, because Math.Max
        ' picks the larger value.
        ColumnWidth.Add(40)
        ColumnWidth.Add(45)
        ColumnWidth.Add(0)
        ColumnWidth.Add(103)
        ColumnWidth.Add(80)
        ' 290 belongs to the Name column, grid index 5, the one column that is left-aligned.
        ColumnWidth.Add(290)
        ColumnWidth.Add(0)
        ColumnWidth.Add(75)
        ColumnWidth.Add(0)
        ColumnWidth.Add(0)

        ' strCol starts at 9, the last fixed column. Each subject adds Score, Perc. and Rank, and
        ' hashTable maps its CourseSubjectId to the grid index of its Score column: the first
        ' subject maps to 10, the second to 13.
        strCol = 9
        ' Per-subject blocks are built only when the student-wise box is both enabled and checked;
        ' in every other case the single block further down is used.
        If ChkStudentswise.Enabled = True And ChkStudentswise.Checked = True Then
            ' In the cross-term report the header query has no term filter and lists each subject
            ' once per term, hence the distinct view here.
            If cboTerm.SelectedValue = -9999 Then
                Dim dtSubject As New DataTable
                ' Distinct by id and short name, since dt may list a subject more than once.
                dtSubject = dt.DefaultView.ToTable(True, "CourseSubjectId", "ShortName")

                dtSubject = dtSubject.DefaultView.ToTable()
                Dim SubjWidth As Double

                SubjWidth = 360 / dtSubject.Rows.Count
                ' Example: three subjects add nine headers and nine widths and move strCol from 9
                ' to 18.
                For i = 0 To dtSubject.Rows.Count - 1
                    HeaderList.Add("Score")
                    HeaderList.Add("Perc.")
                    HeaderList.Add("Rank")
                    ' SortedList.Add throws on a duplicate key, so the subject list must hold each
                    ' CourseSubjectId once.
                    hashTable.Add(dtSubject.Rows(i)("CourseSubjectId"), strCol + 1)
                    ' hashTableTerm is keyed by position, 0 for the first subject, and holds that
                    ' subject's short name.
                    hashTableTerm.Add(i, dtSubject.Rows(i)("ShortName"))

                    ColumnWidth.Add(50)
                    ColumnWidth.Add(50)
                    ColumnWidth.Add(50)
                    strCol += 3
                Next
                ' dtTempSub keeps the distinct subjects behind the score column blocks.
                dtTempSub = New DataTable
                ' dtTempSub is taken again from dtSubject, which is already distinct, so it lists
                ' the same subjects in the same order.
                dtTempSub = dtSubject.DefaultView.ToTable(True, "CourseSubjectId", "ShortName")
            Else
                Dim SubjWidth As Double

                SubjWidth = 360 / dt.Rows.Count

                ' Each row of dt adds one Score, Perc. and Rank block, so the block count equals
                ' dt's row count.
                For i = 0 To dt.Rows.Count - 1
                    HeaderList.Add("Score")
                    HeaderList.Add("Perc.")
                    HeaderList.Add("Rank")
                    ' This branch reads dt directly rather than a distinct view, so dt itself must
                    ' list each CourseSubjectId once for hashTable.Add.
                    hashTable.Add(dt.Rows(i)("CourseSubjectId"), strCol + 1)
                    hashTableTerm.Add(i, dt.Rows(i)("ShortName"))
                    ColumnWidth.Add(50)
                    ColumnWidth.Add(50)
                    ColumnWidth.Add(50)
                    strCol += 3
                Next
                dtTempSub = New DataTable
                ' Here dtTempSub is the distinct view of dt, which matches dt row for row when
                ' each subject appears once.
                dtTempSub = dt.DefaultView.ToTable(True, "CourseSubjectId", "ShortName")
            End If
        Else
            ' Overall mode shows a single Score, Perc. and Rank block.
            HeaderList.Add("Score")
            HeaderList.Add("Perc.")
            HeaderList.Add("Rank")
            ColumnWidth.Add(120)
            ColumnWidth.Add(120)
            ColumnWidth.Add(120)
            strCol = strCol + 3
            hashTable.Add(9999, strCol + 1)
            hashTableTerm.Add(9999, "")
            ' Only this branch clears hashTableSubj.
            hashTableSubj.Clear()
        End If

        Dim strHead As String()
        Dim strWidth() As Double
        ' Both lists are copied to arrays; strWidth is indexed by grid column, so strWidth(i)
        ' lines up with Columns(i) in the loop below.
        strHead = HeaderList.ToArray
        strWidth = ColumnWidth.ToArray
        uDgdfillHeader(dgvTrialMarkEntryRpt, strHead)
        uDgdSetColumnWidthAuto(dgvTrialMarkEntryRpt, strWidth)
        udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, {5})
        udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, {1, 3, 4, 7})
        Dim r As Rectangle
        With myDataGrid
            ' Resizing is enabled while the columns are adjusted and set back to DisableResizing
            ' once the header style is in place, just before the fixed height is assigned.
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
            ' Columns from 9 on sort only from code; the earlier ones cannot be sorted. Column 5
            ' is left-aligned and all others are centred.
            For i = 1 To strCol
                If i >= 9 Then
                    .Columns(i).SortMode = DataGridViewColumnSortMode.Programmatic
                Else
                    .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                End If


                .Columns(i).Width = Math.Max(strWidth(i), .Columns(i).MinimumWidth) ' Mono refuses a width under the minimum; .NET takes the minimum
                If i = 5 Then
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                Else
                    .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                End If
                ' Every column from 1 up to strCol becomes read-only; column 0 is reopened after
                ' the loop.
                .Columns(i).ReadOnly = True

            Next
            .Columns(0).ReadOnly = False
            dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font = New Font(DefaultFont, FontStyle.Bold)
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            ' Student-wise headers get the taller band.
            If ChkStudentswise.Checked Then .ColumnHeadersHeight = 60 Else .ColumnHeadersHeight = 40
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' Repaints only the header band so the new height and bold font show.
            r = .DisplayRectangle()
            r.Height = .ColumnHeadersHeight
            .Invalidate(r)
        End With


        ' These working columns exist only in memory and are added after loading. Rank is typed
        ' Integer and Percentage Double.
        dtRpt.Columns.Add("Rank", GetType(Integer))
        ' RowGroup, ColumnGroup and Slno are added without a type, so they hold strings.
        dtRpt.Columns.Add("RowGroup")
        dtRpt.Columns.Add("ColumnGroup")
        dtRpt.Columns.Add("Slno")
        dtRpt.Columns.Add("Percentage", GetType(Double))

        ' The serial counters restart on every run.
        Slno = 0
        SlnoPrint = 0


        'get total of score
        Dim TotalScore As Integer = 0
        ' IIf evaluates both branches, so Compute runs twice. The sum is held in an Integer and is
        ' rounded. When every Score is null or they total zero, the method stops after the message
        ' with the headers already drawn.
        TotalScore = IIf(IsDBNull(dtRpt.Compute("SUM(Score)", "")) = True, "0", dtRpt.Compute("SUM(Score)", ""))
        ' For example, Scores summing to 0.4 become 0 in the Integer and end the method here.
        If TotalScore = 0 Then uMsgE("No Data For Specified Condition") : Exit Sub

        ' Every row gets a number in Percentage; a row without a Score gets 0.
        For i = 0 To dtRpt.Rows.Count - 1
            If IsDBNull(dtRpt.Rows(i)("Score")) = True Then
                dtRpt.Rows(i)("Percentage") = 0
            Else
                ' Perc comes out of Format(...) in the queries, so it arrives as text. The Double
                ' column Percentage holds it as a number.
                dtRpt.Rows(i)("Percentage") = dtRpt.Rows(i)("Perc")


            End If


        Next

        ' Called only after Rank, RowGroup, ColumnGroup, Slno and Percentage exist on dtRpt and
        ' the column maps are filled.
        FillGrid_By_Wisemethod()

        ' Clear empties the table object dtRpt held before it is replaced. Copy keeps the new
        ' dtRpt separate from dtDEMOFINAL.
        dtRpt.Clear()
        dtRpt = dtDEMOFINAL.Copy

        ' The search group is shown only on this path, after the grid has been filled.
        grpSearch.Visible = True

        ' Cell 5 is the Name column, counting the checkbox column at 0; an empty first Name cell
        ' is reported the same way as a grid with no rows.
        If myDataGrid.RowCount = 0 Then
            uMsgE("No Data For Specified Condition")
        ElseIf myDataGrid.Rows(0).Cells(5).Value Is Nothing Then
            uMsgE("No Data For Specified Condition")
        End If
        ' Clears only the local alias; the grid itself is untouched.
        myDataGrid = Nothing
        ShowHeaders = True


    End Sub

End Class
