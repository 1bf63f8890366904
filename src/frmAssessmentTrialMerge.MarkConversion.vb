' Merges a student's marks from several trials into one mark per subject, converts them to a
' percentage and grade, and saves the result inside a caller's OleDb transaction. convertMarkIn
' first rescales each trial mark in convertMarkDt to the target trial's MaxMark.
' CovertMarkPerAndGrade then reads the ConvertScore and CVTMaxMark columns that convertMarkIn
' adds. It reduces each student/subject pair to one row, using best, average, average of the best
' N, or the first row, depending on the checked radio button. The save methods then write
' header-by and detail rows with the same tranObj. The fill methods repopulate the dependent combo
' boxes as selections change.
Imports System.Data.Common
Imports System.Data.OleDb
Partial Class frmAssessmentTrialMerge
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Writes one USATrialEntryBy row per subject. When cboSubject holds neither -9999 nor -9998,
    ''' the subjects are the dtSubject rows whose CourseSubjectId matches. Otherwise they are the
    ''' distinct SubjectId values of dt, so dt must be supplied in that case.
    ''' </summary>
    Private Sub saveTrialMarkentryBy(ByVal tranObj As System.Data.OleDb.OleDbTransaction, ByVal trialEntryId As Long, ByVal CourseSubjectId As Long, Optional ByVal dt As DataTable = Nothing)
        Dim drSub() As DataRow
        Dim dtsubId As New DataTable
        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            drSub = dtSubject.Select("CourseSubjectId=" & CourseSubjectId)
        Else
            ' ToTable(True, "SubjectId") removes duplicates, so dt rows for one subject across
            ' many students give a single header row. For example, 40 rows over 3 subjects give 3
            ' rows.
            dtsubId = dt.DefaultView.ToTable(True, "SubjectId")
        End If

        If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -9998 Then
            For i As Integer = 0 To drSub.Count - 1
                Dim Fields As New Hashtable
                Fields.Add("TrialEntryId", trialEntryId)
                Fields.Add("DivisionId", cboDivison.SelectedValue)
                ' A teacher value of -99999 is stored as a null StaffId rather than as the number
                ' itself.
                If cboTeacher.SelectedValue <> -99999 Then
                    Fields.Add("StaffId", cboTeacher.SelectedValue)
                Else
                    Fields.Add("StaffId", DBNull.Value)
                End If
                Fields.Add("UserId", gLoginUserId)
                Fields.Add("EntryDate", strSQL(dtpDate.Value))
                If IsDBNull(drSub(i).Item("SubjectId")) = True Then
                    Fields.Add("SubjectId", DBNull.Value)
                Else
                    Fields.Add("SubjectId", drSub(i).Item("SubjectId"))
                End If
                ' The id lookup and the insert both receive the same tranObj as every other write
                ' in this merge. A new id is requested on each pass, just before its row is saved.
                Fields.Add("TrialEntryById", getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj))
                saveRecords("USATrialEntryBy", Fields, , conSchool, tranObj)
            Next
        Else
            For i As Integer = 0 To dtsubId.Rows.Count - 1
                Dim Fields As New Hashtable
                Fields.Add("TrialEntryId", trialEntryId)
                Fields.Add("DivisionId", cboDivison.SelectedValue)
                If cboTeacher.SelectedValue <> -99999 Then
                    Fields.Add("StaffId", cboTeacher.SelectedValue)
                Else
                    Fields.Add("StaffId", DBNull.Value)
                End If
                Fields.Add("UserId", gLoginUserId)
                Fields.Add("EntryDate", strSQL(dtpDate.Value))
                If IsDBNull(dtsubId.Rows(i).Item("SubjectId")) = True Then
                    Fields.Add("SubjectId", DBNull.Value)
                Else
                    Fields.Add("SubjectId", dtsubId.Rows(i).Item("SubjectId"))
                End If
                Fields.Add("TrialEntryById", getNewId("TrialEntryById", "USATrialEntryBy", conSchool, tranObj))
                saveRecords("USATrialEntryBy", Fields, , conSchool, tranObj)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Inserts one USATrialMarkEntryDet row per dt row under trialEntId. Description is always
    ''' null.
    ''' </summary>
    Private Sub saveTrialMarkEntryDet(ByVal tranObj As System.Data.OleDb.OleDbTransaction, ByVal dt As DataTable, ByVal trialEntId As Long)
        For i = 0 To dt.Rows.Count - 1
            Dim Fields As New Hashtable
            Fields.Add("TrialEntryId", trialEntId)
            Fields.Add("AdmissionNo", dt.Rows(i).Item("AdmissionNo"))
            Fields.Add("Mark", dt.Rows(i).Item("Mark"))
            Fields.Add("MarkInPer", dt.Rows(i).Item("MarkInPer"))
            Fields.Add("GradeId", dt.Rows(i).Item("GradeId"))
            Fields.Add("Attendance", strSQL(dt.Rows(i).Item("Attendance")))
            Fields.Add("Description", DBNull.Value)
            Fields.Add("TrialEntryDetId", getNewId("TrialEntryDetId", "USATrialMarkEntryDet", conSchool, tranObj))
            saveRecords("USATrialMarkEntryDet", Fields, , conSchool, tranObj)
        Next
        ' The counter advances once per call, not once per row. The progress bar therefore
        ' measures calls against TotalStudCount.
        IncstudCnt += 1
        setProgressBar(TotalStudCount, IncstudCnt)
    End Sub
    ''' <summary>
    ''' Returns the target trial's CourseSubjectTrialId and MaxMark for each course subject in
    ''' subjectIds. The result is limited to the assessment in cboAssessPromo and the trial and term
    ''' currently selected.
    ''' </summary>
    Private Function getToCourseSubjectTrialId(ByVal tranObj As OleDbTransaction)
        Dim dtCourseSubjectTrialId As New DataTable
        dtCourseSubjectTrialId = getDataTable("SELECT CourseSubjectTrialId,CourseSubjectId,MaxMark FROM USACourseSubjectTrial" _
                                              & " INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId =USACourseSubjectAssessment.CourseSubjectAssessmentId " _
                                              & " WHERE CourseSubjectId IN (" & subjectIds & ") And AssessmentId =" & cboAssessPromo.SelectedValue & " And TrialId =" _
                                              & cboTrial.SelectedValue & " And TermId=" & cboTerm.SelectedValue, conSchool, tranObj)
        Return dtCourseSubjectTrialId
    End Function
    ''' <summary>
    ''' Rescales each row of convertMarkDt to the target trial's MaxMark. Rows whose CourseSubjectId
    ''' has no target trial keep null ConvertScore and CVTMaxMark.
    ''' </summary>
    Private Sub convertMarkIn(ByVal tranObj As System.Data.OleDb.OleDbTransaction)
        Dim dtCourseSubjectTrialId As New DataTable
        Dim dr() As DataRow

        dtCourseSubjectTrialId = getToCourseSubjectTrialId(tranObj)
        ' Columns.Add throws if a column of that name already exists. This method therefore runs
        ' at most once for a given convertMarkDt. The new columns are untyped and hold strings.
        convertMarkDt.Columns.Add("ConvertScore")
        convertMarkDt.Columns.Add("CVTMaxMark")
        For i As Integer = 0 To convertMarkDt.Rows.Count - 1
            dr = dtCourseSubjectTrialId.Select("CourseSubjectId=" & convertMarkDt.Rows(i).Item("CourseSubjectId"))
            If dr.Count > 0 Then
                convertMarkDt.Rows(i).Item("CVTMaxMark") = dr(0).Item("MaxMark")
                ' An absent row scores 0 instead of being left null. The average modes below
                ' therefore count it as a zero.
                If convertMarkDt.Rows(i).Item("Attendance") = "A" Then
                    convertMarkDt.Rows(i).Item("ConvertScore") = 0
                Else
                    ' For example, Mark 18 out of a source MaxMark of 25, moved to a target
                    ' MaxMark of 50, gives (18 / 25) * 50 = 36.
                    convertMarkDt.Rows(i).Item("ConvertScore") = (convertMarkDt.Rows(i).Item("Mark") / convertMarkDt.Rows(i).Item("MaxMark")) * dr(0).Item("MaxMark")
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Builds one output row per course subject and student that has rows in dt. Each pair's
    ''' several trial scores are reduced to a single Mark, MarkInPer and GradeId. Pairs with no
    ''' target trial, or with no rows in dt, produce no output row.
    ''' </summary>
    Private Function CovertMarkPerAndGrade(ByVal dt As DataTable, ByVal tranObj As System.Data.OleDb.OleDbTransaction) As DataTable
        Dim dtCourseSubjectTrialId As New DataTable
        Dim dtbest As New DataTable
        Dim dtAvg As New DataTable
        Dim dt2 As New DataTable
        ' ConvertScore is typed Decimal here so that the DESC sort in the average-of-best mode
        ' orders numerically, not as text.
        dt2.Columns.Add("ConvertScore", GetType(Decimal))
        dt2.Columns.Add("Attendance")
        dtCourseSubjectTrialId = getToCourseSubjectTrialId(tranObj)

        Dim drNoOfTrials() As DataRow
        Dim dtTrialEntryDet As New DataTable
        Dim dtGrade As New DataTable
        dtTrialEntryDet.Columns.Add("CourseSubjectTrialId")
        dtTrialEntryDet.Columns.Add("CourseSubjectId")
        dtTrialEntryDet.Columns.Add("AdmissionNo")
        dtTrialEntryDet.Columns.Add("Mark")
        dtTrialEntryDet.Columns.Add("MarkInPer")
        dtTrialEntryDet.Columns.Add("GradeId")
        dtTrialEntryDet.Columns.Add("Attendance")
        dtTrialEntryDet.Columns.Add("SubjectId", GetType(Int64))
        dtGrade = getGrade(tranObj)
        For i As Integer = 0 To dtCourseSubjectId.Rows.Count - 1
            drNoOfTrials = dtCourseSubjectTrialId.Select("CourseSubjectId=" & dtCourseSubjectId.Rows(i).Item("CourseSubjectId"))
            If drNoOfTrials.Count > 0 Then
                Dim drTrialrowsCount() As DataRow
                Dim findex As Integer
                Dim percentage As Decimal
                For a As Integer = 0 To dtAdmissionNo.Rows.Count - 1

                    drTrialrowsCount = dt.Select("CourseSubjectId=" & dtCourseSubjectId.Rows(i).Item("CourseSubjectId") & " And AdmissionNo=" & dtAdmissionNo.Rows(a).Item("AdmissionNo"))

                    If drTrialrowsCount.Count > 0 Then
                        Dim dttrial As New DataTable
                        dttrial = drTrialrowsCount.CopyToDataTable
                        dtTrialEntryDet.Rows.Add()
                        ' Every output row takes the first target trial row's
                        ' CourseSubjectTrialId. SubjectId comes from the first matching source
                        ' row.
                        dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("CourseSubjectTrialId") = drNoOfTrials(0).Item("CourseSubjectTrialId")
                        dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("CourseSubjectId") = dtCourseSubjectId.Rows(i).Item("CourseSubjectId")
                        dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("SubjectId") = drTrialrowsCount(0).Item("SubjectId")
                        dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("AdmissionNo") = dtAdmissionNo.Rows(a).Item("AdmissionNo")
                        ' findex becomes 1 when at least one considered trial has Attendance "P".
                        ' A student absent in every considered trial is then saved below as absent
                        ' with null mark, percentage and grade.
                        If rbBest.Checked Then

                            Dim bestConvertScore As Decimal = 0
                            findex = 0
                            For f As Integer = 0 To drTrialrowsCount.Count - 1


                                ' Keeps the highest ConvertScore. For example, scores 30 and 36
                                ' with CVTMaxMark 50 give Mark 36 and a percentage of 72.
                                If bestConvertScore < Val(drTrialrowsCount(f).Item("ConvertScore")) Then
                                    bestConvertScore = drTrialrowsCount(f).Item("ConvertScore")
                                End If

                                If drTrialrowsCount(f).Item("Attendance") = "P" Then
                                    findex = 1
                                End If
                            Next
                            bestConvertScore = getTwoDecimals(bestConvertScore)
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("Mark") = bestConvertScore
                            percentage = CDec((bestConvertScore / drTrialrowsCount(0).Item("CVTMaxMark")) * 100)

                            percentage = ourRound(percentage)
                        ElseIf rbtAverage.Checked Then
                            Dim sum As Decimal = 0
                            Dim avg As Decimal
                            findex = 0
                            For f As Integer = 0 To drTrialrowsCount.Count - 1
                                If IsDBNull(drTrialrowsCount(f).Item("ConvertScore")) = False Then
                                    sum += Val(drTrialrowsCount(f).Item("ConvertScore"))
                                End If
                                If drTrialrowsCount(f).Item("Attendance") = "P" Then
                                    findex = 1
                                End If
                            Next
                            ' The divisor is the number of checked trials, not the number of rows
                            ' found. For example, scores 30 and 36 with two trials checked give 66
                            ' / 2 = 33, and 66 percent out of 50.
                            avg = sum / chklbTrial.CheckedItems.Count
                            avg = getTwoDecimals(avg)
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("Mark") = avg
                            percentage = CDec((avg / drTrialrowsCount(0).Item("CVTMaxMark")) * 100)

                            percentage = ourRound(percentage)

                        ElseIf rbtAvgofBest.Checked Then
                            Dim admNo As Integer = dtAdmissionNo.Rows(a).Item("AdmissionNo")
                            findex = 0
                            dtbest = drTrialrowsCount.CopyToDataTable

                            dt2.Clear()
                            For j = 0 To dtbest.Rows.Count - 1
                                If IsDBNull(dtbest.Rows(j).Item("ConvertScore")) = False Then
                                    dt2.Rows.Add()
                                    dt2.Rows(j).Item("ConvertScore") = dtbest.Rows(j).Item("ConvertScore")
                                    dt2.Rows(j).Item("Attendance") = dtbest.Rows(j).Item("Attendance")
                                End If
                            Next

                            ' The scores are sorted highest first, so taking the first trl rows
                            ' yields the best trl scores.
                            dt2.DefaultView.Sort = ("ConvertScore DESC")
                            dt2 = dt2.DefaultView.ToTable

                            Dim sumOfBest As Decimal = 0
                            Dim trl As Int32 = 0
                            Dim avgBest As Decimal = 0
                            ' The assignment converts txtAvgBest's text to an Int32 count of best
                            ' trials to average.
                            trl = txtAvgBest.Text

                            ' If fewer scores exist than trl, all of them are summed. The division
                            ' below still uses trl. For example, with trl 2, scores 40, 36 and 30
                            ' give (40 + 36) / 2 = 38, while a single score of 40 gives 20.
                            If dt2.Rows.Count >= trl Then
                                For ab = 0 To trl - 1
                                    If IsDBNull(dt2.Rows(ab).Item("ConvertScore")) = False Then
                                        sumOfBest += dt2.Rows(ab).Item("ConvertScore")
                                    End If
                                    ' Only the top trl rows decide attendance in this mode. A "P"
                                    ' in a lower-ranked trial does not count.
                                    If dt2.Rows(ab).Item("Attendance") = "P" Then
                                        findex = 1
                                    End If
                                Next
                            Else
                                For ac = 0 To dt2.Rows.Count - 1
                                    If IsDBNull(dt2.Rows(ac).Item("ConvertScore")) = False Then
                                        sumOfBest += dt2.Rows(ac).Item("ConvertScore")
                                    End If
                                    If dt2.Rows(ac).Item("Attendance") = "P" Then
                                        findex = 1
                                    End If
                                Next
                            End If

                            avgBest = (sumOfBest / trl)
                            avgBest = getTwoDecimals(avgBest)
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("Mark") = avgBest
                            percentage = CDec((avgBest / drTrialrowsCount(0).Item("CVTMaxMark")) * 100)

                            percentage = ourRound(percentage)
                        Else
                            Dim convertScore As Decimal = 0
                            If drTrialrowsCount(0).Item("Attendance") = "A" Then
                                percentage = 0
                                findex = 0
                            Else
                                findex = 1
                                convertScore = drTrialrowsCount(0).Item("ConvertScore")
                                convertScore = getTwoDecimals(convertScore)

                                dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("Mark") = convertScore
                                percentage = (convertScore / drTrialrowsCount(0).Item("CVTMaxMark")) * 100

                                percentage = ourRound(percentage)
                            End If
                        End If
                        If findex = 0 Then
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("Attendance") = "A"
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("Mark") = DBNull.Value
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("MarkInPer") = DBNull.Value
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("GradeId") = DBNull.Value

                        Else
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("Attendance") = "P"
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("MarkInPer") = percentage
                            Dim dr() As DataRow
                            ' The grade is the first row whose MinPercentage to MaxPercentage
                            ' range, bounds included, contains the rounded percentage. For
                            ' example, 72 falls in a 70–79 band.
                            dr = dtGrade.Select("MinPercentage<=" & percentage & " And MaxPercentage>=" & percentage)
                            dtTrialEntryDet.Rows(dtTrialEntryDet.Rows.Count - 1).Item("GradeId") = dr(0).Item("GradeId")
                        End If
                    End If
                Next
            End If
        Next
        Return dtTrialEntryDet
    End Function
    ''' <summary>
    ''' Loads the grade bands used by CovertMarkPerAndGrade. They are filtered by the value
    ''' getPartId returns, which is compared against GradeTypeId.
    ''' </summary>
    Private Function getGrade(ByVal tranObj As OleDbTransaction) As DataTable
        Dim PartId As Integer
        PartId = getPartId(tranObj)
        Dim dt As DataTable
        dt = getDataTable("Select GradeId, USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage  FROM USAGradeMaster" _
                          & " WHERE USAGradeMaster.GradeTypeId=" & PartId, conSchool, tranObj)
        Return dt
    End Function
    ''' <summary>
    ''' Returns the GradeTypeId of the USACoursePart row for gcnstPart1Id and the selected course.
    ''' It returns 0 when no such row exists, because the Integer starts at its default.
    ''' </summary>
    Private Function getPartId(ByVal tranObj As OleDbTransaction) As Integer
        Dim PartId As Integer
        Dim dt As DataTable
        dt = getDataTable("Select PartId,GradeTypeId,EntryMethod FROM USACoursePart WHERE PartId=" & gcnstPart1Id _
                                                     & " And CourseId=" & cboCourse.SelectedValue, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            PartId = dt.Rows(0).Item("GradeTypeId")
        End If
        Return PartId
    End Function
    ''' <summary>
    ''' Lists only staff whose TeachingStaff flag is non-zero.
    ''' </summary>
    Private Sub fillTeacher()
        cboTeacher.DataSource = Nothing
        cboTeacher.Items.Clear()
        ucboFillBySort("StaffID", "Name", "Staffs WHERE TeachingStaff<>0", cboTeacher, conSchool)
    End Sub
    ''' <summary>
    ''' Resets every selector. The dependent ones use a WHERE 1=2 filter, which matches no row, so
    ''' they start with no data rows until a parent selection refills them.
    ''' </summary>
    Private Sub initCombo()
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, , , , , "CourseOrder")
        cboDivison.DataSource = Nothing
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", cboDivison, conSchool, False, False, True, , , , , "SlOrder")
        cboTerm.DataSource = Nothing
        ucboFillBySort("USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, , , , , "USATermMaster.TermOrder")
        cboSubject.DataSource = Nothing
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, , , , , "")

        fillOptionSubject()

        fillAssessNotPromo()
        fillAssessPromo()
        cboTrial.DataSource = Nothing
        ucboFillBySort("distinct USATrialMaster.TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, , , , , "")
        fillTeacher()
    End Sub

    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        ' A course value of -99999 empties the term list. Any other course lists the distinct
        ' terms that have trials set up for subjects of that course's gcnstPart1Id part, ordered
        ' by TermOrder.
        If cboCourse.SelectedValue <> -99999 Then
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject" _
           & " INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial ON USATermMaster.TermId = USACourseSubjectTrial.TermId)" _
           & " ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)" _
            & " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where USACoursePart.CourseId=" & cboCourse.SelectedValue & " And USACoursePart.PartId=" & gcnstPart1Id, cboTerm, conSchool, False, False, True, , , , , "USATermMaster.TermOrder")
        Else

            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, , , , , "USATermMaster.TermOrder")
        End If
    End Sub
    ''' <summary>
    ''' Lists promotion assessments, those with ConsiderPromotion 'Y', shared by the selected
    ''' subjects.
    ''' </summary>
    Private Sub fillAssessPromo()

        cboAssessPromo.DataSource = Nothing
        cboAssessPromo.Items.Clear()
        SelectedSubjectsIds()
        ' In Visual Basic, comparing a String with Nothing also treats "" as equal. An empty
        ' subjectIds therefore takes the empty-list branch too.
        If cboSubject.SelectedValue <> -99999 And subjectIds <> Nothing Then
            ' HAVING keeps an assessment only when its count of CourseSubjectAssessment rows among
            ' subjectIds equals countSub. For example, with countSub 3, an assessment set up on
            ' only two of the subjects is dropped.
            ucboFillBySort("Distinct USAAssessmentMaster.AssessmentId", "AssessmentShort", " USACourseSubjectAssessment INNER JOIN USAAssessmentMaster " _
                         & "ON USACourseSubjectAssessment.AssessmentId = USAAssessmentMaster.AssessmentId WHERE CourseSubjectId in (" & subjectIds & ") And  ConsiderPromotion=" & strSQL("Y") _
                         & "group by  USAAssessmentMaster.AssessmentId,USAAssessmentMaster.AssessmentShort" & vbCrLf _
                         & "having Count(USACourseSubjectAssessment.CourseSubjectAssessmentId) = " & countSub, cboAssessPromo, conSchool)
        Else

            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessPromo, conSchool)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors fillAssessPromo for assessments with ConsiderPromotion 'N', filling cboAssessment
    ''' instead. It uses the same countSub match on the selected subjects.
    ''' </summary>
    Private Sub fillAssessNotPromo()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        SelectedSubjectsIds()
        If cboSubject.SelectedValue <> -99999 And subjectIds <> Nothing Then
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", " USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId" & vbCrLf _
                          & "where (USACourseSubjectAssessment.CourseSubjectId) In (" & subjectIds & ") " _
                          & " and ConsiderPromotion=" & strSQL("N") & "group by USAAssessmentMaster.AssessmentShort, USAAssessmentMaster.AssessmentId" & vbCrLf _
                          & "having count(USACourseSubjectAssessment.CourseSubjectAssessmentId) = " & countSub, cboAssessment, conSchool)

        Else

            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool)
        End If
    End Sub
End Class
