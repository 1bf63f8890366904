' Rescales each student's raw tool marks for the selected assessment, trial and term to the tool's
' maximum, combines several trial scores into one mark per student and subject, grades it, and
' saves the trial mark entry records. convertMarkIn must run first, because it adds
' ToolConvertScore and ToolCVTMaxMark to convertMarkDt, and CovertMarkPerAndGrade reads rows that
' carry those columns. Both methods take the maximum marks from getToCourseSubjectTrialId, whose
' query depends on subjectIds and on the assessment, trial and term combo boxes. SaveAll then
' writes the header, details, entry-by and tool details in the caller's transaction, all under one
' trial entry id.
Imports System.Data.OleDb

Partial Public Class frmAssessmentToolMerge
    Inherits System.Windows.Forms.Form

    '=========================================================================

    ' New Function To Convert Mark
    Private Sub convertMarkIn(tranObj As OleDbTransaction)
        ' Each convertMarkDt row whose ToolId matches a tool in the max-mark query gets that
        ' tool's ToolMax as ToolCVTMaxMark, and its raw ToolMark is rescaled from ToolMaxMark to
        ' ToolMax. Example: ToolMark 18 out of ToolMaxMark 25 with ToolMax 50 gives 18 / 25 * 50 =
        ' 36. Rows with no matching tool keep both new columns DBNull.
        Dim maxmarkDt As New DataTable
        Dim dr() As DataRow
        Dim dtss As New DataTable

        maxmarkDt = getToCourseSubjectTrialId(tranObj)
        ' Both columns are added without a type, so they are String columns that hold the numbers
        ' as text. Columns.Add throws if the name already exists, so this method can run only once
        ' per convertMarkDt.
        convertMarkDt.Columns.Add("ToolConvertScore")
        convertMarkDt.Columns.Add("ToolCVTMaxMark") 'adding column to convertMarkDt
        For i As Integer = 0 To convertMarkDt.Rows.Count - 1
            ' The filter builds an unquoted numeric comparison on ToolId, and only the first match
            ' dr(0) is used.
            dr = maxmarkDt.Select("ToolId=" & convertMarkDt.Rows(i)("ToolId"))
            If dr.Count > 0 Then
                convertMarkDt.Rows(i)("ToolCVTMaxMark") = dr(0)("ToolMax")

                ' Absent rows score 0 whatever their raw mark. Present rows with no raw mark also
                ' score 0, so later code tells the two apart by attendance, not by score.
                If convertMarkDt.Rows(i)("Attendance") = "A" Then
                    convertMarkDt.Rows(i)("ToolConvertScore") = 0 ' If the Attendance is A then it will update Zero
                Else
                    If Not IsDBNull(convertMarkDt.Rows(i)("ToolMark")) Then
                        convertMarkDt.Rows(i)("ToolConvertScore") = (convertMarkDt.Rows(i)("ToolMark") / convertMarkDt.Rows(i)("ToolMaxMark")) * dr(0)("ToolMax")
                    Else
                        convertMarkDt.Rows(i)("ToolConvertScore") = 0
                        ' If the Attendance is P and Absence mark then it will update Zero 
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns one row per trial tool of the selected subjects, assessment, trial and term, with
    ''' the trial id, subject, trial tool id, the trial's MaxMark, the tool's MaxMark as ToolMax,
    ''' and ToolId. The callers then filter this result in memory.
    ''' </summary>
    Private Function getToCourseSubjectTrialId(tranObj As OleDbTransaction)
        Dim maxDt As New DataTable
        ' The values are concatenated into the SQL text, so subjectIds must form a valid IN list
        ' of numeric ids, and each combo box must have a selected value.
        maxDt = getDataTable("Select USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectAssessment.CourseSubjectId,USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectTrial.MaxMark, USACourseSubjectTrialTool.MaxMark As ToolMax, USACourseSubjectTrialTool.ToolId
                            FROM(USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubjectTrialTool On USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId
                            WHERE(((USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & ")) And ((USACourseSubjectAssessment.AssessmentId)= " & cboAssessPromo.SelectedValue & ") And ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") And ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ")  );", conSchool, tranObj)

        Return maxDt

    End Function

    ''' <summary>
    ''' Builds one result row for each subject in dtCourseSubjectId and student in dtAdmissionNo
    ''' that has converted scores in dt, but only for subjects that have the tool chosen in cboTool.
    ''' The radio buttons decide how several trial scores combine: best, average over the checked
    ''' trials, average of the top N, or the first row only. The combined score goes to T_Mark and
    ''' Mark, its percentage of ToolCVTMaxMark to T_MarkInPer, and the matching grade band to
    ''' T_GradeId. MarkInPer and GradeId are never filled.
    ''' </summary>
    Private Function CovertMarkPerAndGrade(dt As DataTable, tranObj As OleDbTransaction) As DataTable
        Dim dr() As DataRow
        Dim Sel() As DataRow
        Dim maxDt As New DataTable
        Dim returnDt As New DataTable
        Dim DtCal As New DataTable
        ' DtCal is reused for every student. It is cleared at each use and replaced by its sorted
        ' copy, which keeps these columns. The Decimal type makes the descending sort numeric
        ' rather than textual.
        DtCal.Columns.Add("ToolConvertScore", GetType(Decimal))
        DtCal.Columns.Add("Attendance")

        maxDt = getToCourseSubjectTrialId(tranObj)

        Dim tempDt As New DataTable
        tempDt.Columns.Add("CourseSubjectTrialId")
        tempDt.Columns.Add("CourseSubjectId")
        tempDt.Columns.Add("CourseSubjectTrialToolId")
        tempDt.Columns.Add("AdmissionNo")
        tempDt.Columns.Add("T_Mark")
        tempDt.Columns.Add("T_MarkInPer")
        tempDt.Columns.Add("T_GradeId")
        tempDt.Columns.Add("Mark")
        tempDt.Columns.Add("MarkInPer")
        tempDt.Columns.Add("GradeId")
        tempDt.Columns.Add("Attendance")

        Dim gradeDt As DataTable
        gradeDt = getGrade(tranObj)
        Dim markPercentage As Decimal
        Dim Atcnt As Integer
        For i As Integer = 0 To dtCourseSubjectId.Rows.Count - 1
            ' Only the first matching trial tool row supplies CourseSubjectTrialId and
            ' CourseSubjectTrialToolId, and it does so for every student of the subject.
            dr = maxDt.Select("CourseSubjectId=" & dtCourseSubjectId.Rows(i)("CourseSubjectId") & "And ToolId=" & cboTool.SelectedValue)
            If dr.Count > 0 Then
                For j As Integer = 0 To dtAdmissionNo.Rows.Count - 1
                    ' Sel holds all of this student's converted rows for the subject. Sel(0)
                    ' supplies ToolCVTMaxMark for the percentage in every mode.
                    Sel = dt.Select("CourseSubjectId=" & dtCourseSubjectId.Rows(i)("CourseSubjectId") & " And AdmissionNo=" & dtAdmissionNo.Rows(j)("AdmissionNo"))
                    If Sel.Count > 0 Then
                        tempDt.Rows.Add()
                        tempDt.Rows(tempDt.Rows.Count - 1)("CourseSubjectTrialId") = dr(0)("CourseSubjectTrialId")

                        tempDt.Rows(tempDt.Rows.Count - 1)("CourseSubjectId") = dtCourseSubjectId.Rows(i)("CourseSubjectId")
                        tempDt.Rows(tempDt.Rows.Count - 1)("CourseSubjectTrialToolId") = dr(0)("CourseSubjectTrialToolId")
                        tempDt.Rows(tempDt.Rows.Count - 1)("AdmissionNo") = dtAdmissionNo.Rows(j)("AdmissionNo")

                        ' Best keeps the largest score, starting from 0, and marks the student
                        ' present if any row is P. Example: scores 30, 36.5 and 0 with
                        ' ToolCVTMaxMark 50 give T_Mark 36.5 and 36.5 / 50 * 100 = 73 percent
                        ' before ourRound.
                        If rbBest.Checked Then ''         Best
                            Dim rbBestMarkConvert As Decimal = 0
                            Atcnt = 0
                            For k As Integer = 0 To Sel.Count - 1
                                If rbBestMarkConvert < Val(Sel(k)("ToolConvertScore")) Then
                                    rbBestMarkConvert = Sel(k)("ToolConvertScore")
                                End If
                                If Sel(k)("Attendance") = "P" Then
                                    Atcnt = 1
                                End If
                            Next
                            rbBestMarkConvert = getTwoDecimals(rbBestMarkConvert)
                            tempDt.Rows(tempDt.Rows.Count - 1)("T_Mark") = rbBestMarkConvert
                            markPercentage = (rbBestMarkConvert / Sel(0)("ToolCVTMaxMark")) * 100
                            markPercentage = ourRound(markPercentage)
                            tempDt.Rows(tempDt.Rows.Count - 1)("Mark") = rbBestMarkConvert

                        ElseIf rbtAverage.Checked Then ''        Average

                            ' Average divides by the number of trials checked in chklbTrial, not
                            ' by Sel.Count, so a missing row or null score counts as zero.
                            ' Example: scores 30 and 40 with three trials checked give 70 / 3
                            ' before getTwoDecimals. With no trials checked, the Decimal division
                            ' throws.
                            Dim chklist As Integer = chklbTrial.CheckedItems.Count

                            Dim total As Decimal = 0
                            Atcnt = 0
                            For k As Integer = 0 To Sel.Count - 1
                                If Not IsDBNull(Sel(k)("ToolConvertScore")) Then
                                    total += Val(Sel(k)("ToolConvertScore"))
                                End If

                                If Sel(k)("Attendance") = "P" Then
                                    Atcnt = 1
                                End If


                            Next
                            Dim rbtAvgConvert As Decimal = total / chklist

                            rbtAvgConvert = getTwoDecimals(rbtAvgConvert)
                            tempDt.Rows(tempDt.Rows.Count - 1)("T_Mark") = rbtAvgConvert
                            markPercentage = (rbtAvgConvert / Sel(0)("ToolCVTMaxMark")) * 100
                            markPercentage = ourRound(markPercentage)
                            tempDt.Rows(tempDt.Rows.Count - 1)("Mark") = (rbtAvgConvert)

                        ElseIf rbtAvgofBest.Checked Then ''' Average top number of trial marks

                            Dim AdmitNotemp As Integer = dtAdmissionNo.Rows(j)("AdmissionNo")
                            Atcnt = 0

                            ' Only rows with a non-null score are copied, together with their
                            ' attendance. Rows left unmatched by convertMarkIn drop out here,
                            ' while absent rows carry 0 and stay.
                            returnDt = Sel.CopyToDataTable()
                            DtCal.Clear()
                            For z As Integer = 0 To returnDt.Rows.Count - 1
                                If Not IsDBNull(returnDt.Rows(z)("ToolConvertScore")) Then
                                    DtCal.Rows.Add()
                                    DtCal.Rows(DtCal.Rows.Count - 1)("ToolConvertScore") = returnDt.Rows(z)("ToolConvertScore")
                                    DtCal.Rows(DtCal.Rows.Count - 1)("Attendance") = returnDt.Rows(z)("Attendance")
                                End If

                            Next
                            ''----to get top avg marks by descending ordering---------
                            DtCal.DefaultView.Sort = "ToolConvertScore DESC"

                            DtCal = DtCal.DefaultView.ToTable()


                            Dim totalConvertscore As Decimal = 0
                            Dim cnt As Integer = 0
                            Dim rbtAvgofBestMark As Decimal = 0

                            ' cnt is the number of top scores to average and is converted from the
                            ' text box. Text that does not convert to an integer makes this line
                            ' throw.
                            cnt = txtAvgBest.Text
                            ' Only the top cnt rows are summed, and only their attendance counts.
                            ' A P row ranked below them, for example one scoring 0, leaves the
                            ' student marked absent.
                            If DtCal.Rows.Count >= cnt Then
                                For y As Integer = 0 To cnt - 1

                                    If Not IsDBNull(DtCal.Rows(y)("ToolConvertScore")) Then
                                        totalConvertscore += DtCal.Rows(y)("ToolConvertScore")
                                    End If
                                    If DtCal.Rows(y)("Attendance") = "P" Then
                                        Atcnt = 1
                                    End If

                                Next
                            Else
                                For y As Integer = 0 To DtCal.Rows.Count - 1

                                    If Not IsDBNull(DtCal.Rows(y)("ToolConvertScore")) Then
                                        totalConvertscore += DtCal.Rows(y)("ToolConvertScore")
                                    End If
                                    If DtCal.Rows(y)("Attendance") = "P" Then
                                        Atcnt = 1
                                    End If

                                Next
                            End If


                            ' The divisor stays cnt even when fewer scores exist. Example: with
                            ' cnt 2, scores 40, 35 and 20 give 75 / 2 = 37.5, but a single score
                            ' of 40 gives 40 / 2 = 20.
                            rbtAvgofBestMark = totalConvertscore / cnt
                            rbtAvgofBestMark = getTwoDecimals(rbtAvgofBestMark)

                            tempDt.Rows(tempDt.Rows.Count - 1)("T_Mark") = rbtAvgofBestMark

                            markPercentage = (rbtAvgofBestMark / Sel(0)("ToolCVTMaxMark")) * 100
                            markPercentage = ourRound(markPercentage)
                            tempDt.Rows(tempDt.Rows.Count - 1)("Mark") = rbtAvgofBestMark
                        Else ' 1 trial
                            ' Single-trial mode uses only Sel(0). When that row is absent, T_Mark
                            ' and Mark are never set, and the block below clears them anyway.
                            Dim rbtMarkConvert As Decimal = 0
                            If Sel(0)("Attendance") = "A" Then
                                markPercentage = 0
                                Atcnt = 0
                            Else
                                Atcnt = 1
                                rbtMarkConvert = getTwoDecimals(Sel(0)("ToolConvertScore"))
                                tempDt.Rows(tempDt.Rows.Count - 1)("T_Mark") = rbtMarkConvert
                                markPercentage = (rbtMarkConvert / Sel(0)("ToolCVTMaxMark")) * 100
                                markPercentage = ourRound(markPercentage)
                                tempDt.Rows(tempDt.Rows.Count - 1)("Mark") = rbtMarkConvert
                            End If
                        End If
                        ' Atcnt 0 means no counted row was present, so the student is stored as
                        ' absent with every mark and grade column null. Otherwise the rounded
                        ' percentage is graded.
                        If Atcnt = 0 Then
                            tempDt.Rows(tempDt.Rows.Count - 1)("Attendance") = "A"
                            tempDt.Rows(tempDt.Rows.Count - 1)("T_Mark") = DBNull.Value
                            tempDt.Rows(tempDt.Rows.Count - 1)("T_MarkInPer") = DBNull.Value
                            tempDt.Rows(tempDt.Rows.Count - 1)("T_GradeId") = DBNull.Value
                            tempDt.Rows(tempDt.Rows.Count - 1)("Mark") = DBNull.Value
                            tempDt.Rows(tempDt.Rows.Count - 1)("MarkInPer") = DBNull.Value
                            tempDt.Rows(tempDt.Rows.Count - 1)("GradeId") = DBNull.Value
                        Else
                            tempDt.Rows(tempDt.Rows.Count - 1)("Attendance") = "P"
                            tempDt.Rows(tempDt.Rows.Count - 1)("T_MarkInPer") = markPercentage
                            Dim dr1() As DataRow
                            ' Picks the first grade band whose inclusive MinPercentage to
                            ' MaxPercentage range holds the percentage. If no band holds it,
                            ' dr1(0) throws.
                            dr1 = gradeDt.Select("MinPercentage<=" & markPercentage & " And MaxPercentage>=" & markPercentage)
                            tempDt.Rows(tempDt.Rows.Count - 1)("T_GradeId") = dr1(0)("GradeId")
                        End If

                    End If
                Next

            End If


        Next
        Return tempDt
    End Function

    ''' <summary>
    ''' Finds or creates the USATrialMarkEntry header for the trial first, because that step
    ''' supplies trialEntryId. The details, entry-by record and tool details are then written under
    ''' that id in the same transaction, with IncstudCnt reset to 0 just before
    ''' saveTrialMarkEntryDet.
    ''' </summary>
    Private Sub SaveAll(dt As DataTable, tranObj As OleDbTransaction, CourseSubId As Long, CourseSubjetTrialId As Long)
        Dim trialEntryId As Long
        trialEntryId = alreadyExistTrialEntryId(tranObj, CourseSubjetTrialId)
        Dim paramhash As New Hashtable
        paramhash.Add("CourseSubjectTrialId", CourseSubjetTrialId)
        paramhash.Add("CourseSubjectId", CourseSubId)
        paramhash.Add("TermId", cboTerm.SelectedValue)
        ' A value of -1 from alreadyExistTrialEntryId means there is no header yet, so a new id is
        ' drawn and saved with an empty condition. Otherwise the same fields are saved against the
        ' existing TrialEntryId.
        If trialEntryId = -1 Then
            trialEntryId = getNewId("TrialEntryId", "USATrialMarkEntry", conSchool, tranObj)
            paramhash.Add("TrialEntryId", trialEntryId)
            saveRecords("USATrialMarkEntry", paramhash, "", conSchool, tranObj)
        Else
            saveRecords("USATrialMarkEntry", paramhash, "TrialEntryId=" & trialEntryId, conSchool, tranObj)

        End If

        IncstudCnt = 0
        saveTrialMarkEntryDet(tranObj, dt, trialEntryId)

        saveTrialMarkentryBy(tranObj, trialEntryId, CourseSubId)
        saveToolMarkEntryDet(tranObj, dt, CourseSubjetTrialId)

    End Sub
    ''' <summary>
    ''' Reads the grade bands for the grade type that getPartId returns. When no course part row
    ''' exists, that type is 0.
    ''' </summary>
    Private Function getGrade(tranObj As OleDbTransaction) As DataTable
        Dim partId As Integer
        partId = getPartId(tranObj)

        getGrade = getDataTable("Select GradeId, USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage  FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & partId, conSchool, tranObj)
    End Function

    ''' <summary>
    ''' Returns the GradeTypeId of the USACoursePart row for gcnstPart1Id and the selected course.
    ''' When there is no such row, it returns the Integer default 0.
    ''' </summary>
    Private Function getPartId(tranObj As OleDbTransaction) As Integer

        Dim dt As New DataTable
        dt = getDataTable("Select PartId,GradeTypeId,EntryMethod FROM USACoursePart WHERE PartId=" & gcnstPart1Id & " And CourseId=" & cboCourse.SelectedValue, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            getPartId = dt.Rows(0)("GradeTypeId")
        End If
    End Function
    ''' <summary>
    ''' Returns the TrialEntryId of the first header row for the trial, or -1 when the query returns
    ''' no row. The query runs twice, once to test for a row and once to read its value.
    ''' </summary>
    Private Function alreadyExistTrialEntryId(tranObj As OleDbTransaction, Course_SubjectTrialId As Integer) As Long
        alreadyExistTrialEntryId = -1

        Dim Sql = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry WHERE USATrialMarkEntry.CourseSubjectTrialId=" & Course_SubjectTrialId
        Dim cmd As New OleDbCommand(Sql, conSchool, tranObj)
        If cmd.ExecuteScalar IsNot Nothing Then
            alreadyExistTrialEntryId = cmd.ExecuteScalar
        End If

    End Function
    ''' <summary>
    ''' Writes the USATrialEntryBy record, holding division, teacher, user and entry date, once for
    ''' each dtSubject row of the course subject. When cboOption is enabled, the selected option is
    ''' stored as SubjectId and the existing record is matched by entry, division and subject.
    ''' Otherwise SubjectId is null and matching uses entry and division only.
    ''' </summary>
    Private Sub saveTrialMarkentryBy(tranObj As OleDbTransaction, trialEntryId As Long, CourseSubjectId As Long)
        Dim dt As DataTable
        Dim dr() As DataRow

        dt = New DataTable
        Dim dtTemp As New DataTable

        dr = dtSubject.Select("CourseSubjectId=" & CourseSubjectId)

        If cboOption.Enabled = True Then
            For j As Integer = 0 To dr.Count - 1
                Dim params As New Hashtable
                params.Add("TrialEntryId", trialEntryId)
                params.Add("DivisionId", cboDivison.SelectedValue)
                ' A teacher selection of -99999 is stored as a null StaffId.
                If cboTeacher.SelectedValue <> -99999 Then
                    params.Add("StaffId", cboTeacher.SelectedValue)
                Else
                    params.Add("StaffId", DBNull.Value)
                End If
                params.Add("UserId", gLoginUserId)
                params.Add("EntryDate", strSQL(dtpDate.Value))

                params.Add("SubjectId", cboOption.SelectedValue)
                dt = getDataTable("SELECT USATrialEntryBy.TrialEntryById
                        FROM USATrialEntryBy
                        WHERE (((USATrialEntryBy.TrialEntryId)=" & trialEntryId & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivison.SelectedValue & ") AND ((USATrialEntryBy.SubjectId)=" & cboOption.SelectedValue & "));", conSchool, tranObj)

                If dt.Rows.Count > 0 Then
                    ' A matching record is saved by its TrialEntryById. Otherwise a new id is
                    ' drawn and the record is saved with an empty condition.
                    saveRecords("USATrialEntryBy", params, "TrialEntryById= " & dt.Rows(0)("TrialEntryById"), conSchool, tranObj)
                Else
                    ' TrialEntryById is added only on the new-record path, so the save of an
                    ' existing record leaves the id out of its field set.
                    params.Add("TrialEntryById", getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj))
                    saveRecords("USATrialEntryBy", params, "", conSchool, tranObj)
                End If
            Next
        Else
            For j As Integer = 0 To dr.Count - 1
                Dim params As New Hashtable
                params.Add("TrialEntryId", trialEntryId)
                params.Add("DivisionId", cboDivison.SelectedValue)
                If cboTeacher.SelectedValue <> -99999 Then
                    params.Add("StaffId", cboTeacher.SelectedValue)
                Else
                    params.Add("StaffId", DBNull.Value)
                End If
                params.Add("UserId", gLoginUserId)
                params.Add("EntryDate", strSQL(dtpDate.Value))
                ' SubjectId is null here, which fits the lookup below that ignores subject.
                params.Add("SubjectId", DBNull.Value)

                dt = getDataTable("SELECT USATrialEntryBy.TrialEntryById
                        FROM USATrialEntryBy
                        WHERE (((USATrialEntryBy.TrialEntryId)=" & trialEntryId & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivison.SelectedValue & "));", conSchool, tranObj)

                If dt.Rows.Count > 0 Then
                    saveRecords("USATrialEntryBy", params, "TrialEntryById= " & dt.Rows(0)("TrialEntryById"), conSchool, tranObj)
                Else
                    params.Add("TrialEntryById", getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj))
                    saveRecords("USATrialEntryBy", params, "", conSchool, tranObj)
                End If
            Next
        End If
    End Sub

End Class
