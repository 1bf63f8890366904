' Builds a JSON mark sheet file for the students in dtUpload and writes it piece by piece with the
' Visual Basic Print file routines. generateJsonMrkSheet reads the course, division, trial and
' term combo boxes and queries conSchool for each student's promotion-counted marks. It groups
' those marks by trial and pads in subjects that have no marks. For each trial it works out
' converted marks, totals, percentages, grades and dense ranks in the DataTable dtAssWise, then
' prints that table. The output file name is kept in strJsonFileName, the open handle in fileNum,
' and IsjsonGenerated tells callers whether anything was produced; the Finally block closes the
' file whether the body finishes or throws.
Imports System.Data.OleDb

Partial Public Class frmUploadToWeb
    Inherits Form

    ''' <summary>
    ''' Writes one JSON object for each student in dtUpload who has marks for the selected term.
    ''' Each object holds a block of totals and a SubjectMarkDetails array for every trial. Besides
    ''' the combo boxes it reads studAdmnNo, cboTrial.Tag and gcnstPart1Id. It leaves its working
    ''' tables in the form fields dtMarks, dtTrial and dtAssWise and the last division head count in
    ''' studentCount, so those fields hold the last student's data when it returns.
    ''' </summary>
    Private Sub generateJsonMrkSheet()
        Dim conditionStr As String = "1=1"
        Dim gradeTable As New DataTable
        Dim dtCreateJsonAssesment, dtCreateJsonSubject, dt_StdCount As New DataTable
        Dim dt_RnkDiv As New DataTable
        Dim dt_RnkSub As New DataTable
        Dim dt_Div_StdRank As New DataTable
        Dim dt_Sub_StdRank As New DataTable
        Dim trialIds As String
        Dim trialqry As String
        Dim subTrialqry As String
        Dim termquery As String
        Dim qry As String
        Dim qryPart1, qryPart2, qryPart3, qryPart4 As String
        Dim gtitle As String
        Dim i As Integer

        ' Cleared before anything else so that if a later step throws, the flag stays 0; it
        ' becomes 1 only after the student loop finishes on a non-empty gate result.
        IsjsonGenerated = 0

        Dim filePath As String
        Dim InstitutionId As String
        ' The installation id is used three times: as the per-installation sub-folder, as the file
        ' name prefix, and as the text placed in front of each admission number for
        ' StudentOfflineId.
        InstitutionId = getParams("INSTALLATION-ID", conReg, Nothing)
        ' The folder is not created here, so FileOpen in Output mode needs it to exist already;
        ' the trailing backslash lets the file name be appended directly.
        filePath = "C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & InstitutionId & "\"

        ' Rnd returns a value in [0, 1), so Int(100000000 * Rnd() + 1) lies between 1 and
        ' 100000000; for Rnd = 0.25 the suffix is 25000001. The name goes into the form field
        ' strJsonFileName rather than a local, so it outlives this call.
        strJsonFileName = InstitutionId & "_rallerel_marksheet" & Int((100000000.0 * Rnd()) + 1) & ".json"
        ' FreeFile supplies an unused file number; it is kept in the form field fileNum, and every
        ' Print and the final FileClose go through it.
        fileNum = FreeFile()

        ' OpenMode.Output creates the file or truncates an existing one. The Try starts only after
        ' the open succeeds, so the Finally only ever closes a handle that was actually opened.
        FileOpen(fileNum, filePath & strJsonFileName, OpenMode.Output)
        Try
        ' Opens the top-level JSON array; each student object printed in the loop goes inside it,
        ' and the matching closing bracket is written after the loop even when no student had
        ' marks.
        Print(fileNum, "[")
        ' getTrialId is called before cboTrial is read for the trial filters that follow.
        Call getTrialId()
        If cboDivision.SelectedValue <> -9999 Then
            conditionStr = conditionStr & " AND  USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue
        End If

        ' A concrete trial id filters on that single TrialId. Either of the values -9999 and -9998
        ' switches to an IN list taken from cboTrial.Tag, so for those selections the Tag must
        ' hold ids in a form SQL IN accepts. trialqry starts as Nothing, which VB concatenates as
        ' an empty string.
        If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
            trialqry = trialqry & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
        ElseIf cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
            trialqry = trialqry & " And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
        End If

        ' Covers every admission number in studAdmnNo at once and is used only as the gate at the
        ' If below. When it returns no rows the student loop is skipped, only the two array
        ' brackets are written and IsjsonGenerated stays 0. The string is overwritten inside the
        ' loop.
        qryPart1 = "SELECT DISTINCT USASubjectMaster.SubjectName, USATrialMaster.TrialName, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USACourseSubjectTrial.MaxMark, " &
            "USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USASubjectMaster.SubjectStatus, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion, " &
            "USACourseSubjectTrial.TermId, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder, USATermMaster.TermName
                                FROM USATermMaster INNER JOIN (USATrialMaster INNER JOIN ((USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN ((USATrialEntryBy INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId
                                WHERE USATrialMarkEntryDet.AdmissionNo IN (" & studAdmnNo & ")  " & trialqry & " AND USACourseSubjectAssessment.ConsiderPromotion='y' AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & "
                                ORDER BY USACourseSubject.SlOrder"

        Dim totalMaxMark As String
        Dim termReportType As String = ""

        ' primKeyAdmnNo doubles as a separator flag: it is 0 until the first student object is
        ' opened, so a comma is printed before every object except the first. This relies on Val
        ' of each written admission number being non-zero.
        Dim primKeyAdmnNo As Long
        Dim primKey As String

        If getDataTable(qryPart1, conSchool, Nothing).Rows.Count <> 0 Then
            ' Each dtUpload row is one student. A student whose own query returns no marks is
            ' skipped without printing anything, so the comma logic below counts only students
            ' that are actually written.
            For j As Integer = 0 To dtUpload.Rows.Count - 1
                ' Rebuilt from empty for each student so the trial filter appears once in each
                ' per-student query instead of piling up across passes.
                trialqry = ""

                If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                    trialqry = trialqry & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
                ElseIf cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
                    trialqry = trialqry & " And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
                End If
                ' Uses the same joins as the gate query, restricted to this one admission number
                ' and with TrialOrder and AssessmentOrder added. Because of the INNER JOINs, only
                ' subjects with a mark-entry row for this student come back; subjects without one
                ' are padded in later from gradeTable.
                qryPart1 = "SELECT DISTINCT USASubjectMaster.SubjectName, USATrialMaster.TrialName, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USACourseSubjectTrial.MaxMark, " &
                "USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USASubjectMaster.SubjectStatus, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion, " &
                "USACourseSubjectTrial.TermId, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder, USATermMaster.TermName, USACourseSubjectTrial.TrialOrder, USACourseSubjectAssessment.AssessmentOrder
                                FROM USATermMaster INNER JOIN (USATrialMaster INNER JOIN ((USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN ((USATrialEntryBy INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId
                                WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & dtUpload.Rows(j).Item("AdmissionNo") & ")  " & trialqry & " AND ((USACourseSubjectAssessment.ConsiderPromotion)='y') AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))
                                ORDER BY USACourseSubject.SlOrder"

                dtMarks = getDataTable(qryPart1, conSchool, Nothing)

                If dtMarks.Rows.Count <> 0 Then

                    ' Columns.Add with only a name creates String columns, so every value later
                    ' stored in these derived columns is held as text and printed back as that
                    ' text. The A_ columns carry raw term totals, the con_ columns carry converted
                    ' marks, and the two rank columns carry division and subject ranks.
                    dtMarks.Columns.Add("A_Total")
                    dtMarks.Columns.Add("A_Perc")
                    dtMarks.Columns.Add("A_Termgrade")
                    dtMarks.Columns.Add("A_MaxMark")
                    dtMarks.Columns.Add("con_Mark")
                    dtMarks.Columns.Add("con_Perc")
                    dtMarks.Columns.Add("con_Grade")
                    dtMarks.Columns.Add("con_MaxMark")
                    dtMarks.Columns.Add("con_TotalMark")
                    dtMarks.Columns.Add("con_TotalPerc")
                    dtMarks.Columns.Add("con_TotalGrade")
                    dtMarks.Columns.Add("totalMaxMark")
                    dtMarks.Columns.Add("DivisionTotalRank")
                    dtMarks.Columns.Add("SubjectTotalRank")

                    ' These accumulators are declared inside the loop body without initialisers,
                    ' and VB keeps such locals' values between passes. That is why TotalMax is set
                    ' to 0 for each student and the running totals are cleared explicitly after
                    ' each trial.
                    Dim conTotalmark, conmarkInPer, TotalMax, GrandmarkInPer As Double
                    Dim gradename, GrandGrade As String
                    Dim TermTotal, TermmarkInPer, SubjectTotal, SubjectmarkInPer As Double
                    Dim TermGrade As String
                    Dim TotalMark, TotalMarkInPer, subTotalMark As Double

                    TotalMax = 0
                    ' primKey keeps this student's admission number from the first mark row; it is
                    ' the key used later when looking up the name of an elected optional subject.
                    primKey = dtMarks.Rows(0).Item("AdmissionNo")

                    Dim abssentCharacter As String = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)

                    ' Reads the installation id again, straight from Params; ExecuteScalar on an
                    ' OleDbCommand needs conReg to be open at this point.
                    qryPart2 = "SELECT SValue FROM Params WHERE (SKey = 'INSTALLATION-ID')"
                    Dim InstituteId As String = New OleDbCommand(qryPart2, conReg).ExecuteScalar

                    Dim grandTotalMark As Double
                    Dim divtotalMaxmark As Integer
                    Dim totalSuject, totalPresent As Integer
                    Dim ConversionMarkForVal As String
                    Dim PromotionTitle As String
                    Dim ExamFrequency As String
                    Dim trialName As String

                    ' Prints the separator before the second and later student objects, then
                    ' records this student so that the next one written also gets a comma.
                    If primKeyAdmnNo <> 0 Then
                        Print(fileNum, ",")
                    End If
                    primKeyAdmnNo = Val(dtUpload.Rows(j).Item("AdmissionNo"))

                    Print(fileNum, "{")
                    ' StudentOfflineId is the installation id and the admission number joined as
                    ' text and written unquoted. With installation id 12 and admission number 345
                    ' the value is 12345, which is a JSON number only when both parts are digits.
                    Print(fileNum, """StudentOfflineId"":" & InstitutionId & dtUpload.Rows(j).Item("AdmissionNo") & ",")
                    ' DefaultView.ToTable(True, ...) keeps one row per distinct TrialId and
                    ' TrialName pair, so the loop below handles each trial this student has marks
                    ' in once. The second ToTable call sets no sort, so the order is unchanged.
                    dtTrial = dtMarks.DefaultView.ToTable(True, "TrialId", "TrialName")
                    dtTrial = dtTrial.DefaultView.ToTable()


                    For k As Integer = 0 To dtTrial.Rows.Count - 1

                        Dim trialRows() As DataRow
                        ' Takes this student's marks for one trial. CopyToDataTable keeps dtMarks'
                        ' schema, including the derived columns added above, so dtAssWise can be
                        ' filled in place.
                        trialRows = dtMarks.Select("TrialId=" & dtTrial.Rows(k).Item("TrialId"))

                        If trialRows.Count > 0 Then
                            dtAssWise = trialRows.CopyToDataTable()

                            qryPart2 = "Select DISTINCT USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentShort, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName
                                                From USATrialMaster INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                                                WHERE ((USACourseSubjectTrial.TrialId)=" & dtTrial.Rows(k).Item("TrialId") & ")"

                            ' Only the AssessmentShort of the first returned row is used, as the
                            ' middle part of ExamName. The query must return at least one row for
                            ' this trial; with none, Rows(0) throws and the Finally only closes
                            ' the file.
                            gtitle = getDataTable(qryPart2, conSchool, Nothing).Rows(0).Item("AssessmentShort")
                            gtitle = replaceWaste(gtitle)

                            subTrialqry = ""
                            ' subTrialqry repeats the trial filter so that gradeTable's subject
                            ' list is limited to the same trials as the student's marks.
                            If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                                subTrialqry = subTrialqry & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
                            ElseIf cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
                                subTrialqry = subTrialqry & "  And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
                            End If

                            ' Lists every promotion-counted subject of the selected course for
                            ' part gcnstPart1Id, the trial filter and the term, in SlOrder and
                            ' then name order. It is the full subject list that the student's rows
                            ' are checked against, and the sequence the total-stamping loops below
                            ' compare index by index.
                            qryPart2 = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USASubjectMaster.SubjectStatus, USACourseSubject.SlOrder   FROM (USASubjectMaster INNER JOIN ((USACoursePart  INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster  INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON  USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId =  USACourseSubject.SubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId =  USACourseSubjectTrial.CourseSubjectAssessmentId " &
                             "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId= " & gcnstPart1Id & " " & subTrialqry & " And TermId=" & cboTerm.SelectedValue & " and ConsiderPromotion='Y' " &
                             " GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder, USASubjectMaster.SubjectStatus ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "

                            gradeTable = getDataTable(qryPart2, conSchool, Nothing)

                            For g As Integer = 0 To gradeTable.Rows.Count - 1

                                ' Counts this student's rows for the subject. When there are none,
                                ' a blank row is appended with only the name, id and SlOrder, so
                                ' the subject still appears in the output with Mark left as DBNull
                                ' and takes the null branch when printed. Example: gradeTable
                                ' lists English, Maths and Science but marks exist only for
                                ' English and Maths, so a Science row is added.
                                Dim gradeRows As Int32 = dtAssWise.Select("CourseSubjectId=" & gradeTable.Rows(g).Item("CourseSubjectId")).Count

                                Dim rowNos As Integer
                                If gradeRows = 0 Then
                                    rowNos = dtAssWise.Rows.Count()
                                    dtAssWise.Rows.Add()
                                    dtAssWise.Rows(rowNos).Item("SubjectName") = gradeTable.Rows(g).Item("SubjectName")
                                    dtAssWise.Rows(rowNos).Item("CourseSubjectId") = gradeTable.Rows(g).Item("CourseSubjectId")
                                    dtAssWise.Rows(rowNos).Item("SlOrder") = gradeTable.Rows(g).Item("SlOrder")
                                End If


                            Next

                            ' Sorting on SlOrder moves padded rows into their course position.
                            ' ToTable then fixes that order in the rows themselves, because the
                            ' loops below read Rows by index, not the view.
                            dtAssWise.DefaultView.Sort = "SlOrder ASC"
                            dtAssWise = dtAssWise.DefaultView.ToTable()

                            Dim ClassRank, DivisionRank As String
                            ClassRank = ""
                            DivisionRank = ""
                            ' IIf evaluates both arguments, so getParams may be called twice, and
                            ' an empty setting gives 0. When ConversionMarkForVal is 0, every
                            ' converted mark becomes 0 and each row takes the zero branch with
                            ' grade E, so the printed totals fall back to the raw term figures.
                            ConversionMarkForVal = IIf(getParams("UASASSESSMENTCONVERTIONMARK", conReg, Nothing) <> "", getParams("UASASSESSMENTCONVERTIONMARK", conReg, Nothing), 0)
                            ' totalSuject counts subjects after padding, so subjects with no mark
                            ' still add to the converted maximum.
                            totalSuject = dtAssWise.Rows.Count()

                            ' Converts each mark onto a common scale of ConversionMarkForVal.
                            ' Example: Mark 45 out of MaxMark 50 with a conversion mark of 20
                            ' gives 45 / 50 * 20 = 18, which is passed through twoDecimal. The
                            ' percentage is then ourRound(18 / 20 * 100), that is ourRound(90),
                            ' and the grade comes from the band holding it. A MaxMark of 0 makes
                            ' the Double division give Infinity or NaN rather than throw.
                            For vMco As Integer = 0 To dtAssWise.Rows.Count - 1
                                If Not IsDBNull(dtAssWise.Rows(vMco).Item("Mark")) Then

                                    conTotalmark = Val(dtAssWise.Rows(vMco).Item("Mark")) / Val(dtAssWise.Rows(vMco).Item("MaxMark")) * CDbl(ConversionMarkForVal)
                                    conTotalmark = twoDecimal(conTotalmark)

                                End If

                                ' A converted mark of zero covers three cases: a padded row or
                                ' DBNull Mark (conTotalmark was reset to 0 after the previous
                                ' row), a real mark of 0, and a conversion mark of 0. All three
                                ' skip the grade lookup and get percentage 0 and grade E.
                                If conTotalmark = 0 Then
                                    conmarkInPer = 0
                                    gradename = "E"

                                Else
                                    conmarkInPer = ourRound(conTotalmark / ConversionMarkForVal * 100)

                                    ' The grade is the GradeName whose Minpercentage to
                                    ' MaxPercentage band contains the percentage, inclusive at
                                    ' both ends. The lookup is limited to the grade type linked to
                                    ' the selected course's partid 1 row, and the same lookup is
                                    ' repeated for the converted grand total and the raw term
                                    ' total.
                                    Dim fromG As String = "USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid "
                                    Dim fieldG As String = "GradeName"
                                    Dim whereCondG As String = "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & conmarkInPer & " And MaxPercentage >= " & conmarkInPer & ""
                                    gradename = getValue(fromG, fieldG, whereCondG, Nothing, Nothing)
                                End If

                                ' Every row, padded or not, gets all four converted columns, so
                                ' con_Mark always holds a value when the totals loop below reads
                                ' it.
                                dtAssWise.Rows(vMco).Item("con_Mark") = conTotalmark
                                dtAssWise.Rows(vMco).Item("con_Perc") = conmarkInPer
                                dtAssWise.Rows(vMco).Item("con_Grade") = gradename
                                dtAssWise.Rows(vMco).Item("con_MaxMark") = ConversionMarkForVal

                                ' Reset after each row so that a row with DBNull Mark cannot
                                ' inherit the previous subject's converted mark.
                                conTotalmark = 0
                            Next

                            ' The converted maximum is the subject count times the conversion
                            ' mark; with 3 subjects and a conversion mark of 20 it is 60. It is an
                            ' Integer, so a fractional product is rounded on assignment.
                            divtotalMaxmark = totalSuject * ConversionMarkForVal


                            For vSm As Integer = 0 To dtAssWise.Rows.Count - 1
                                If Not IsDBNull(dtAssWise.Rows(vSm).Item("con_Mark")) Then
                                    ' grandTotalMark adds every row's converted mark for this
                                    ' trial, with padded and absent subjects adding 0. It is reset
                                    ' to 0 only after the trial's output has been printed.
                                    grandTotalMark += Val(dtAssWise.Rows(vSm).Item("con_Mark"))
                                    grandTotalMark = twoDecimal(grandTotalMark)
                                End If
                            Next
                            If grandTotalMark = 0 Then
                                GrandmarkInPer = 0
                                GrandGrade = "E"
                            Else
                                ' Example: converted marks 18, 12 and 15 against a maximum of 60
                                ' give 45 / 60 * 100 = 75, and the grade band holding 75 is looked
                                ' up.
                                GrandmarkInPer = ourRound(grandTotalMark / divtotalMaxmark * 100)

                                Dim fromG As String = "USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid "
                                Dim fieldG As String = "GradeName"
                                Dim whereCondG As String = "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & GrandmarkInPer & " And MaxPercentage >= " & GrandmarkInPer & ""
                                GrandGrade = getValue(fromG, fieldG, whereCondG, Nothing, Nothing)
                            End If
                            For vSg As Integer = 0 To dtAssWise.Rows.Count - 1
                                ' Totals are only stamped on rows whose CourseSubjectId matches
                                ' the gradeTable row at the same index. This relies on both tables
                                ' listing subjects in the same SlOrder sequence. Rows of dtAssWise
                                ' past gradeTable's last row get no totals.
                                If vSg < gradeTable.Rows.Count AndAlso dtAssWise.Rows(vSg).Item("CourseSubjectId") = gradeTable.Rows(vSg).Item("CourseSubjectId") Then
                                    dtAssWise.Rows(vSg).Item("con_TotalMark") = grandTotalMark
                                    dtAssWise.Rows(vSg).Item("con_TotalPerc") = GrandmarkInPer
                                    dtAssWise.Rows(vSg).Item("con_TotalGrade") = GrandGrade
                                    dtAssWise.Rows(vSg).Item("totalMaxMark") = divtotalMaxmark
                                End If

                            Next

                            'CalculatingGrandTotal for term total
                            For vTm As Integer = 0 To dtAssWise.Rows.Count - 1
                                ' Raw term totals sum only rows that have a mark, so, unlike the
                                ' converted maximum, padded subjects add nothing to TotalMax.
                                ' Example: 45 of 50 and 30 of 40 with one subject unmarked give
                                ' TermTotal 75 and TotalMax 90, and the percentage is
                                ' ourRound(83.33...).
                                If Not IsDBNull(dtAssWise.Rows(vTm).Item("Mark")) Then
                                    TermTotal += Val(dtAssWise.Rows(vTm).Item("Mark"))
                                    TotalMax += Val(dtAssWise.Rows(vTm).Item("MaxMark"))
                                End If
                            Next
                            If TermTotal = 0 Then
                                TermmarkInPer = 0
                                TermGrade = "E"
                            Else
                                TermmarkInPer = ourRound(TermTotal / TotalMax * 100)

                                Dim fromG As String = "USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid "
                                Dim fieldG As String = "GradeName"
                                Dim whereCondG As String = "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & TermmarkInPer & " And MaxPercentage >= " & TermmarkInPer & ""
                                TermGrade = getValue(fromG, fieldG, whereCondG, Nothing, Nothing)
                            End If

                            For ta As Integer = 0 To dtAssWise.Rows.Count - 1
                                ' Uses the same index-matched stamping as the converted totals,
                                ' writing the raw term total, percentage, grade and maximum into
                                ' the A_ columns.
                                If ta < gradeTable.Rows.Count AndAlso dtAssWise.Rows(ta).Item("CourseSubjectId") = gradeTable.Rows(ta).Item("CourseSubjectId") Then

                                    dtAssWise.Rows(ta).Item("A_Total") = TermTotal
                                    dtAssWise.Rows(ta).Item("A_Perc") = TermmarkInPer
                                    dtAssWise.Rows(ta).Item("A_Termgrade") = TermGrade
                                    dtAssWise.Rows(ta).Item("A_MaxMark") = TotalMax

                                End If
                            Next


                            ' Division rank for this trial. With a specific division chosen,
                            ' students are ranked within it; otherwise the branch below ranks the
                            ' student inside the student's own division, read from Students. In
                            ' both cases a student's score is the sum over promotion subjects of
                            ' Mark / MaxMark * 100, so each subject weighs the same whatever its
                            ' maximum mark.
                            If cboDivision.SelectedValue <> -9999 Then
                                qryPart2 = " SELECT A.AdmissionNo, A.TotalMark  ,Name
                                                   FROM (SELECT  USATrialMarkEntryDet.AdmissionNo,Name,SUM( ([USATrialMarkEntryDet].[Mark]/ [USACourseSubjectTrial].[MaxMark])*100 ) as TotalMark
			                                       FROM (((((USATrialMarkEntry           
			                                       INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId=USATrialMarkEntryDet.TrialEntryId)
		                                           INNER JOIN Students ON  USATrialMarkEntryDet.AdmissionNo=Students.AdmissionNo)
			                                       INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId=USACourseSubjectTrial.CourseSubjectTrialId)
			                                       INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
			                                       INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
			                                       INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId 
			                                       WHERE  DivisionId=" & cboDivision.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & dtTrial.Rows(k).Item("TrialId") & " 
				                                   AND USACourseSubjectAssessment.ConsiderPromotion='Y'
                                                   GROUP BY USATrialMarkEntryDet.AdmissionNo,Name)  AS A
                                                   GROUP BY A.AdmissionNo, A.TotalMark,Name
                                                   ORDER BY A.TotalMark DESC;"
                                dt_RnkDiv = getDataTable(qryPart2, conSchool, Nothing)
                                ' Rank is added as a String column and filled in the descending
                                ' TotalMark order the query returns.
                                dt_RnkDiv.Columns.Add("Rank")

                                Dim tmark As Double
                                Dim lrank As Integer = 1

                                If dt_RnkDiv.Rows.Count() > 0 Then

                                    ' Dense ranking: equal totals share a rank and the next
                                    ' distinct total gets the next integer. Example: totals 250,
                                    ' 250, 240 and 230 get ranks 1, 1, 2 and 3. Rows with DBNull
                                    ' TotalMark get no rank and leave tmark unchanged.
                                    If Not IsDBNull(dt_RnkDiv.Rows(0).Item("TotalMark")) Then
                                        tmark = dt_RnkDiv.Rows(0).Item("TotalMark")
                                    End If
                                    For tl As Integer = 0 To dt_RnkDiv.Rows.Count() - 1

                                        If Not IsDBNull(dt_RnkDiv.Rows(tl).Item("TotalMark")) Then
                                            If tmark = dt_RnkDiv.Rows(tl).Item("TotalMark") Then
                                                dt_RnkDiv.Rows(tl).Item("Rank") = lrank
                                            Else
                                                tmark = dt_RnkDiv.Rows(tl).Item("TotalMark")
                                                lrank = lrank + 1
                                                dt_RnkDiv.Rows(tl).Item("Rank") = lrank

                                            End If
                                        End If
                                    Next
                                End If
                                Dim dt_StdCountDiv As New DataTable
                                ' studentCount is a form field; it receives the number of students
                                ' in the selected division.
                                qryPart2 = "SELECT Count(*) AS StudCount FROM Students WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & "));"
                                dt_StdCountDiv = getDataTable(qryPart2, conSchool, Nothing)
                                If dt_StdCountDiv.Rows.Count > 0 Then
                                    studentCount = dt_StdCountDiv.Rows(0).Item("StudCount")
                                End If
                                Dim StudRow() As DataRow
                                ' Finds this student's row in the ranking. If the student has no
                                ' marks in the division for this trial, no row matches,
                                ' DivisionRank stays empty and ExamRank prints null.
                                StudRow = dt_RnkDiv.Select("AdmissionNo=" & dtUpload.Rows(j).Item("AdmissionNo"))
                                If StudRow.Count > 0 Then
                                    dt_Div_StdRank = StudRow.CopyToDataTable
                                    ' The same division rank is written to every subject row of
                                    ' dtAssWise, and DivisionRank keeps it for the ExamRank field.
                                    For Div_StdRank As Integer = 0 To dtAssWise.Rows.Count - 1
                                        If Not IsDBNull(dt_Div_StdRank.Rows(0).Item("TotalMark")) Then
                                            If dt_Div_StdRank.Rows(0).Item("AdmissionNo") = dtUpload.Rows(j).Item("AdmissionNo") Then
                                                dtAssWise.Rows(Div_StdRank).Item("DivisionTotalRank") = dt_Div_StdRank.Rows(0).Item("Rank")
                                                DivisionRank = dt_Div_StdRank.Rows(0).Item("Rank")
                                            End If
                                        End If

                                    Next
                                End If
                            Else
                                ' Class Wise

                                Dim dt_StList As New DataTable
                                Dim dtDivision As Integer = 0

                                ' In class-wise mode the student's DivisionID comes from Students
                                ' joined to Divisions. If the admission number has no matching
                                ' row, no division rank is computed.
                                dt_StList = getDataTable("SELECT Students.AdmissionNo, Students.Name, Students.DivisionID, Divisions.Description FROM Students INNER JOIN Divisions ON Students.DivisionID = Divisions.DivisionID where Students.AdmissionNo= " & dtUpload.Rows(j).Item("AdmissionNo") & "", conSchool, Nothing)

                                If dt_StList.Rows.Count > 0 Then

                                    dtDivision = dt_StList.Rows(0).Item("DivisionID")

                                    ' Same ranking query and dense ranking as the division branch,
                                    ' but run for the division found for this student.
                                    qryPart2 = " SELECT A.AdmissionNo, A.TotalMark  ,Name
                                                   FROM (SELECT  USATrialMarkEntryDet.AdmissionNo,Name,SUM( ([USATrialMarkEntryDet].[Mark]/ [USACourseSubjectTrial].[MaxMark])*100 ) as TotalMark
			                                       FROM (((((USATrialMarkEntry           
			                                       INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId=USATrialMarkEntryDet.TrialEntryId)
		                                           INNER JOIN Students ON  USATrialMarkEntryDet.AdmissionNo=Students.AdmissionNo)
			                                       INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId=USACourseSubjectTrial.CourseSubjectTrialId)
			                                       INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
			                                       INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
			                                       INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId 
			                                       WHERE  DivisionId=" & dtDivision & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & dtTrial.Rows(k).Item("TrialId") & " 
				                                   AND USACourseSubjectAssessment.ConsiderPromotion='Y'
                                                   GROUP BY USATrialMarkEntryDet.AdmissionNo,Name)  AS A
                                                   GROUP BY A.AdmissionNo, A.TotalMark,Name
                                                   ORDER BY A.TotalMark DESC;"
                                    dt_RnkDiv = getDataTable(qryPart2, conSchool, Nothing)
                                    dt_RnkDiv.Columns.Add("Rank")

                                    Dim tmark As Double
                                    Dim lrank As Integer = 1

                                    If dt_RnkDiv.Rows.Count() > 0 Then

                                        If Not IsDBNull(dt_RnkDiv.Rows(0).Item("TotalMark")) Then
                                            tmark = dt_RnkDiv.Rows(0).Item("TotalMark")
                                        End If
                                        For tl As Integer = 0 To dt_RnkDiv.Rows.Count() - 1

                                            If Not IsDBNull(dt_RnkDiv.Rows(tl).Item("TotalMark")) Then
                                                If tmark = dt_RnkDiv.Rows(tl).Item("TotalMark") Then
                                                    dt_RnkDiv.Rows(tl).Item("Rank") = lrank
                                                Else
                                                    tmark = dt_RnkDiv.Rows(tl).Item("TotalMark")
                                                    lrank = lrank + 1
                                                    dt_RnkDiv.Rows(tl).Item("Rank") = lrank

                                                End If
                                            End If
                                        Next
                                    End If
                                    Dim dt_StdCountDiv As New DataTable
                                    qryPart2 = "SELECT Count(*) AS StudCount FROM Students WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & "));"
                                    dt_StdCountDiv = getDataTable(qryPart2, conSchool, Nothing)
                                    If dt_StdCountDiv.Rows.Count > 0 Then
                                        studentCount = dt_StdCountDiv.Rows(0).Item("StudCount")
                                    End If
                                    Dim StudRow() As DataRow
                                    StudRow = dt_RnkDiv.Select("AdmissionNo=" & dtUpload.Rows(j).Item("AdmissionNo"))
                                    If StudRow.Count > 0 Then
                                        dt_Div_StdRank = StudRow.CopyToDataTable
                                        For Div_StdRank As Integer = 0 To dtAssWise.Rows.Count - 1
                                            If Not IsDBNull(dt_Div_StdRank.Rows(0).Item("TotalMark")) Then
                                                If dt_Div_StdRank.Rows(0).Item("AdmissionNo") = dtUpload.Rows(j).Item("AdmissionNo") Then
                                                    dtAssWise.Rows(Div_StdRank).Item("DivisionTotalRank") = dt_Div_StdRank.Rows(0).Item("Rank")
                                                    DivisionRank = dt_Div_StdRank.Rows(0).Item("Rank")
                                                End If
                                            End If

                                        Next
                                    End If
                                End If
                            End If

                            ' Subject ranks are computed for each row of dtAssWise against the
                            ' same division choice used above. Elected subjects, marked by
                            ' SubjectStatus O, are ranked among students who chose the same
                            ' SubjectId; other subjects are ranked by CourseSubjectId.
                            If cboDivision.SelectedValue <> -9999 Then
                                For sjs As Integer = 0 To dtAssWise.Rows.Count - 1
                                    If dtAssWise.Rows(sjs).Item("SubjectStatus").ToString() = "O" Then
                                        ' Looks up in USAStudentOptions the SubjectId this student
                                        ' elected for the optional course subject. Rows(0)
                                        ' requires such a row, so a student with no recorded
                                        ' option makes this throw.
                                        Dim gsub As String = getDataTable("SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId, USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectStatus
                                                        FROM USASubjectMaster INNER JOIN  USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                                        WHERE (USAStudentOptions.CourseSubjectId = " & dtAssWise.Rows(sjs).Item("CourseSubjectId") & ") AND (USAStudentOptions.AdmissionNo = " & dtUpload.Rows(j).Item("AdmissionNo") & ")", conSchool, Nothing).Rows(0).Item("SubjectId")

                                        ' Sums each student's percentages for the elected
                                        ' SubjectId in this term, grouped by student and trial.
                                        ' HAVING keeps only the groups for that subject and the
                                        ' current trial, ordered by the sum, highest first.
                                        qryPart2 = "SELECT Sum(USATrialMarkEntryDet.Mark/USACourseSubjectTrial.MaxMark*100) AS TotalMark, USATrialMarkEntryDet.AdmissionNo, Students.Name, USATrialEntryBy.SubjectId
                                                            FROM ((USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                                                            WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='y'))
                                                            GROUP BY USATrialMarkEntryDet.AdmissionNo, Students.Name, USATrialEntryBy.SubjectId, USACourseSubjectTrial.TrialId
                                                            HAVING (((USATrialEntryBy.SubjectId)=" & gsub & ") AND ((USACourseSubjectTrial.TrialId)=" & dtTrial.Rows(k).Item("TrialId") & "))
                                                            ORDER BY Sum(USATrialMarkEntryDet.Mark/USACourseSubjectTrial.MaxMark*100) DESC"

                                    Else
                                        Dim subject As String = dtAssWise.Rows(sjs).Item("CourseSubjectId")

                                        ' For a non-optional subject the ranking query adds a
                                        ' CourseSubjectId filter, so only marks of that one course
                                        ' subject are summed.
                                        qryPart2 = " SELECT A.AdmissionNo, A.TotalMark  ,Name
                                                   FROM (SELECT  USATrialMarkEntryDet.AdmissionNo,Name,SUM( ([USATrialMarkEntryDet].[Mark]/ [USACourseSubjectTrial].[MaxMark])*100 ) as TotalMark
			                                       FROM (((((USATrialMarkEntry           
			                                       INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId=USATrialMarkEntryDet.TrialEntryId)
		                                           INNER JOIN Students ON  USATrialMarkEntryDet.AdmissionNo=Students.AdmissionNo)
			                                       INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId=USACourseSubjectTrial.CourseSubjectTrialId)
			                                       INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
			                                       INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
			                                       INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId 
			                                       WHERE  DivisionId=" & cboDivision.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & dtTrial.Rows(k).Item("TrialId") & "
				                                   AND USACourseSubjectAssessment.ConsiderPromotion='Y' AND USATrialMarkEntry.CourseSubjectId=" & subject & "
                                                   GROUP BY USATrialMarkEntryDet.AdmissionNo,Name)  AS A
                                                   GROUP BY A.AdmissionNo, A.TotalMark,Name
                                                   ORDER BY A.TotalMark DESC;"

                                    End If
                                    ' Padded rows still run a ranking query. The student has no
                                    ' entry in it, so SubjectTotalRank stays DBNull and is printed
                                    ' as null.
                                    dt_RnkSub = getDataTable(qryPart2, conSchool, Nothing)
                                    dt_RnkSub.Columns.Add("SubRank")

                                    ' Dense ranking again, into SubRank: equal subject totals
                                    ' share a rank, so totals 95, 90, 90 and 80 give 1, 2, 2 and
                                    ' 3.
                                    Dim Sub_tmark As Double
                                    Dim Sub_lrank As Integer = 1

                                    If dt_RnkSub.Rows.Count() > 0 Then

                                        If Not IsDBNull(dt_RnkSub.Rows(0).Item("TotalMark")) Then

                                            Sub_tmark = dt_RnkSub.Rows(0).Item("TotalMark")
                                        End If
                                        For Sub_tl As Integer = 0 To dt_RnkSub.Rows.Count() - 1

                                            If Not IsDBNull(dt_RnkSub.Rows(Sub_tl).Item("TotalMark")) Then
                                                If Sub_tmark = dt_RnkSub.Rows(Sub_tl).Item("TotalMark") Then
                                                    dt_RnkSub.Rows(Sub_tl).Item("SubRank") = Sub_lrank
                                                Else
                                                    Sub_tmark = dt_RnkSub.Rows(Sub_tl).Item("TotalMark")
                                                    Sub_lrank = Sub_lrank + 1
                                                    dt_RnkSub.Rows(Sub_tl).Item("SubRank") = Sub_lrank

                                                End If
                                            End If

                                        Next
                                        Dim SubStudRow(), DtRnkSubStudRow() As DataRow

                                        ' Only the current subject row gets the student's subject
                                        ' rank, unlike the division rank, which is written to
                                        ' every row.
                                        SubStudRow = dt_RnkSub.Select("AdmissionNo=" & dtUpload.Rows(j).Item("AdmissionNo"))
                                        If SubStudRow.Count > 0 Then
                                            dt_Sub_StdRank = SubStudRow.CopyToDataTable()
                                            Dim BySID As String

                                            If Not IsDBNull(dt_Sub_StdRank.Rows(0).Item("TotalMark")) Then
                                                If dt_Sub_StdRank.Rows(0).Item("AdmissionNo") = dtUpload.Rows(j).Item("AdmissionNo") Then
                                                    dtAssWise.Rows(sjs).Item("SubjectTotalRank") = dt_Sub_StdRank.Rows(0).Item("SubRank")

                                                End If
                                            End If
                                        End If
                                    End If

                                Next
                            Else

                                Dim dt_StList As New DataTable
                                Dim dtDivision As Integer = 0


                                ' Class-wise subject ranks repeat the logic above, using the
                                ' division read for this student instead of cboDivision. When
                                ' Students has no row for the admission number, no subject rank is
                                ' set.
                                dt_StList = getDataTable("SELECT Students.AdmissionNo, Students.Name, Students.DivisionID, Divisions.Description FROM Students INNER JOIN Divisions ON Students.DivisionID = Divisions.DivisionID where Students.AdmissionNo= " & dtUpload.Rows(j).Item("AdmissionNo") & "", conSchool, Nothing)

                                If dt_StList.Rows.Count > 0 Then

                                    dtDivision = dt_StList.Rows(0).Item("DivisionID")

                                    For sjs As Integer = 0 To dtAssWise.Rows.Count - 1
                                        If dtAssWise.Rows(sjs).Item("SubjectStatus").ToString() = "O" Then

                                            Dim gsub As String = getDataTable("SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId, USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectStatus
                                                        FROM USASubjectMaster INNER JOIN  USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                                        WHERE (USAStudentOptions.CourseSubjectId = " & dtAssWise.Rows(sjs).Item("CourseSubjectId") & ") AND (USAStudentOptions.AdmissionNo = " & dtUpload.Rows(j).Item("AdmissionNo") & ")", conSchool, Nothing).Rows(0).Item("SubjectId")

                                            qryPart2 = "SELECT Sum(USATrialMarkEntryDet.Mark/USACourseSubjectTrial.MaxMark*100) AS TotalMark, USATrialMarkEntryDet.AdmissionNo, Students.Name, USATrialEntryBy.SubjectId
                                                            FROM ((USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                                                            WHERE (((Students.DivisionID)=" & dtDivision & ") AND ((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='y'))
                                                            GROUP BY USATrialMarkEntryDet.AdmissionNo, Students.Name, USATrialEntryBy.SubjectId, USACourseSubjectTrial.TrialId
                                                            HAVING (((USATrialEntryBy.SubjectId)=" & gsub & ") AND ((USACourseSubjectTrial.TrialId)=" & dtTrial.Rows(k).Item("TrialId") & "))
                                                            ORDER BY Sum(USATrialMarkEntryDet.Mark/USACourseSubjectTrial.MaxMark*100) DESC"

                                        Else
                                            Dim subject As String = dtAssWise.Rows(sjs).Item("CourseSubjectId")

                                            qryPart2 = " SELECT A.AdmissionNo, A.TotalMark  ,Name
                                                   FROM (SELECT  USATrialMarkEntryDet.AdmissionNo,Name,SUM( ([USATrialMarkEntryDet].[Mark]/ [USACourseSubjectTrial].[MaxMark])*100 ) as TotalMark
			                                       FROM (((((USATrialMarkEntry           
			                                       INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId=USATrialMarkEntryDet.TrialEntryId)
		                                           INNER JOIN Students ON  USATrialMarkEntryDet.AdmissionNo=Students.AdmissionNo)
			                                       INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId=USACourseSubjectTrial.CourseSubjectTrialId)
			                                       INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)
			                                       INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
			                                       INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId 
			                                       WHERE  DivisionId=" & dtDivision & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & dtTrial.Rows(k).Item("TrialId") & " 
				                                   AND USACourseSubjectAssessment.ConsiderPromotion='Y' AND USATrialMarkEntry.CourseSubjectId=" & subject & "
                                                   GROUP BY USATrialMarkEntryDet.AdmissionNo,Name)  AS A
                                                   GROUP BY A.AdmissionNo, A.TotalMark,Name
                                                   ORDER BY A.TotalMark DESC;"

                                        End If
                                        dt_RnkSub = getDataTable(qryPart2, conSchool, Nothing)
                                        dt_RnkSub.Columns.Add("SubRank")

                                        Dim Sub_tmark As Double
                                        Dim Sub_lrank As Integer = 1

                                        If dt_RnkSub.Rows.Count() > 0 Then

                                            If Not IsDBNull(dt_RnkSub.Rows(0).Item("TotalMark")) Then

                                                Sub_tmark = dt_RnkSub.Rows(0).Item("TotalMark")
                                            End If
                                            For Sub_tl As Integer = 0 To dt_RnkSub.Rows.Count() - 1

                                                If Not IsDBNull(dt_RnkSub.Rows(Sub_tl).Item("TotalMark")) Then
                                                    If Sub_tmark = dt_RnkSub.Rows(Sub_tl).Item("TotalMark") Then
                                                        dt_RnkSub.Rows(Sub_tl).Item("SubRank") = Sub_lrank
                                                    Else
                                                        Sub_tmark = dt_RnkSub.Rows(Sub_tl).Item("TotalMark")
                                                        Sub_lrank = Sub_lrank + 1
                                                        dt_RnkSub.Rows(Sub_tl).Item("SubRank") = Sub_lrank

                                                    End If
                                                End If

                                            Next
                                            Dim SubStudRow(), DtRnkSubStudRow() As DataRow

                                            SubStudRow = dt_RnkSub.Select("AdmissionNo=" & dtUpload.Rows(j).Item("AdmissionNo"))
                                            If SubStudRow.Count > 0 Then
                                                dt_Sub_StdRank = SubStudRow.CopyToDataTable()
                                                Dim BySID As String

                                                If Not IsDBNull(dt_Sub_StdRank.Rows(0).Item("TotalMark")) Then
                                                    If dt_Sub_StdRank.Rows(0).Item("AdmissionNo") = dtUpload.Rows(j).Item("AdmissionNo") Then
                                                        dtAssWise.Rows(sjs).Item("SubjectTotalRank") = dt_Sub_StdRank.Rows(0).Item("SubRank")

                                                    End If
                                                End If
                                            End If
                                        End If

                                    Next
                                End If

                            End If

                            Dim UploadedOn, exam, gTrialName As String
                            ' DateTime.Now is assigned to a String, so the stamp follows the
                            ' current culture's date and time format and is printed in quotes.
                            UploadedOn = DateTime.Now
                            exam = cboTerm.Text
                            exam = replaceWaste(exam)
                            ' gTrialName comes from the same dtTrial row that selected this pass's
                            ' marks.
                            gTrialName = dtTrial.Rows(k).Item("TrialName")
                            gTrialName = replaceWaste(gTrialName)

                            Print(fileNum, """UploadDateTime"":" & """" & UploadedOn & """" & ",")
                            ' ExamName joins the term text, the assessment short name and the
                            ' trial name with >>. Each part is passed through replaceWaste and the
                            ' whole through replaceJson before it is quoted.
                            Print(fileNum, """ExamName"":" & """" & replaceJson(exam & " >> " & gtitle & " >> " & gTrialName) & """" & ",")

                            ' ExamRank is printed unquoted, or as null when no division rank was
                            ' found for this student.
                            If DivisionRank <> "" Then			'Division rank Added (UASAF-57)
                                Print(fileNum, """ExamRank"":" & DivisionRank & ",")
                            Else
                                Print(fileNum, """ExamRank"": null,")
                            End If

                            ' A non-zero conversion mark prints the converted grand total,
                            ' percentage and grade, with the conversion mark as ConvertedMaxScore.
                            ' With 0, the raw TermTotal, its percentage, TermGrade and TotalMax
                            ' are printed instead. Example: converted marks of 45 out of 60 print
                            ' TotalMark 45 and the percentage worked out from 75.
                            If CDbl(ConversionMarkForVal) <> 0 Then  ' Condition added for UASAR6-24
                                Print(fileNum, """TotalMark"":" & grandTotalMark & ",")
                                Print(fileNum, """TotalPercentge"":" & GrandmarkInPer & ",")
                                Print(fileNum, """TotalGrade"":" & """" & replaceJson(GrandGrade) & """" & ",")
                                Print(fileNum, """ConvertedMaxScore"":" & ConversionMarkForVal & ",")
                            Else
                                Print(fileNum, """TotalMark"":" & TermTotal & ",")
                                Print(fileNum, """TotalPercentge"":" & TermmarkInPer & ",")
                                Print(fileNum, """TotalGrade"":" & """" & replaceJson(TermGrade) & """" & ",")
                                Print(fileNum, """ConvertedMaxScore"":" & TotalMax & ",")
                            End If

                            ' SubjectNameStatus works as a first-pass flag. It holds the key name
                            ' only for the first subject, so the SubjectMarkDetails key and its
                            ' opening bracket are printed once, after which it is set to empty.
                            Dim SubjectNameStatus As String
                            SubjectNameStatus = "SubjectMarkDetails"
                            For s As Integer = 0 To dtAssWise.Rows.Count - 1
                                If SubjectNameStatus <> "" Then
                                    Print(fileNum, """" & SubjectNameStatus & """" & ":" & "[")
                                End If
                                Print(fileNum, "{")

                                ' For an elected subject, the name printed is the chosen subject's
                                ' name from USAStudentOptions, keyed by primKey, rather than the
                                ' course subject's own name. SlNo is the 1-based position after
                                ' the SlOrder sort.
                                If dtAssWise.Rows(s).Item("SubjectStatus").ToString() = "O" Then
                                    Dim gsub As String = getDataTable("SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId, USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectStatus
                                                        FROM USASubjectMaster INNER JOIN  USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId
                                                        WHERE (USAStudentOptions.CourseSubjectId = " & dtAssWise.Rows(s).Item("CourseSubjectId") & ") AND (USAStudentOptions.AdmissionNo = " & primKey & ")", conSchool, Nothing).Rows(0).Item("SubjectName")
                                    gsub = replaceWaste(gsub)
                                    Print(fileNum, """SlNo"":" & s + 1 & ",")
                                    Print(fileNum, """Subject"":" & """" & replaceJson(gsub) & """" & ",")
                                Else
                                    Dim subject As String = dtAssWise.Rows(s).Item("SubjectName")
                                    subject = replaceWaste(subject)
                                    Print(fileNum, """SlNo"":" & s + 1 & ",")
                                    Print(fileNum, """Subject"":" & """" & replaceJson(subject) & """" & ",")
                                End If
                                ' There are three output shapes. A marked subject with a
                                ' conversion mark prints its converted score, percentage and
                                ' grade. A marked subject without one prints the stored MarkInPer
                                ' and GradeName with ConvertedScore null. An unmarked or padded
                                ' subject prints nulls and keeps Attendance only when it is A.
                                If Not IsDBNull(dtAssWise.Rows(s).Item("Mark")) Then 'Condition added for UASAR6-24
                                    If CDbl(ConversionMarkForVal) <> 0 Then  ' Condition added for UASAR6-24
                                        Print(fileNum, """MaxScore"":" & dtAssWise.Rows(s).Item("MaxMark") & ",")
                                        Print(fileNum, """Attendance"":" & """" & replaceJson(dtAssWise.Rows(s).Item("Attendance").ToString()) & """" & ",")
                                        Print(fileNum, """Score"":" & dtAssWise.Rows(s).Item("Mark") & ",")
                                        Print(fileNum, """ConvertedScore"":" & dtAssWise.Rows(s).Item("con_Mark") & ",")
                                        Print(fileNum, """Percentage"":" & dtAssWise.Rows(s).Item("con_Perc") & ",")
                                        Print(fileNum, """Grade"":" & """" & replaceJson(dtAssWise.Rows(s).Item("con_Grade").ToString()) & """" & ",")
                                        ' SubjectRank is the last field of the subject object, so
                                        ' it is printed without a trailing comma.
                                        Print(fileNum, """SubjectRank"":" & If(IsDBNull(dtAssWise.Rows(s).Item("SubjectTotalRank")), "null", dtAssWise.Rows(s).Item("SubjectTotalRank").ToString()))
                                    Else ' Condition added for UASAR6-24
                                        Print(fileNum, """MaxScore"":" & dtAssWise.Rows(s).Item("MaxMark") & ",")
                                        Print(fileNum, """Attendance"":" & """" & replaceJson(dtAssWise.Rows(s).Item("Attendance").ToString()) & """" & ",")
                                        Print(fileNum, """Score"":" & dtAssWise.Rows(s).Item("Mark") & ",")
                                        Print(fileNum, """ConvertedScore"":" & " null,")
                                        ' Without a conversion mark, the percentage and grade come
                                        ' straight from the mark-entry rows rather than from the
                                        ' grade-band lookup.
                                        Print(fileNum, """Percentage"":" & dtAssWise.Rows(s).Item("MarkInPer") & ",")
                                        Print(fileNum, """Grade"":" & """" & replaceJson(dtAssWise.Rows(s).Item("GradeName").ToString()) & """" & ",")
                                        Print(fileNum, """SubjectRank"":" & If(IsDBNull(dtAssWise.Rows(s).Item("SubjectTotalRank")), "null", dtAssWise.Rows(s).Item("SubjectTotalRank").ToString()))
                                    End If
                                Else ' Condition added for UASAR6-24
                                    Print(fileNum, """MaxScore"": null,")
                                    ' Only an Attendance of A is kept for an unmarked subject; any
                                    ' other value, including DBNull on a padded row, prints null.
                                    If dtAssWise.Rows(s).Item("Attendance").ToString() = "A" Then 'Condition added for UASAR6-2
                                        Print(fileNum, """Attendance"":" & """" & replaceJson(dtAssWise.Rows(s).Item("Attendance").ToString()) & """" & ",")
                                    Else
                                        Print(fileNum, """Attendance"": null,")
                                    End If
                                    Print(fileNum, """Score"": null,")
                                    Print(fileNum, """ConvertedScore"": null,")
                                    Print(fileNum, """Percentage"": null,")
                                    Print(fileNum, """Grade"": null,")
                                    Print(fileNum, """SubjectRank"": null")
                                End If ' Condition added for UASAR6-24

                                ' The last subject closes both its object and the
                                ' SubjectMarkDetails array; earlier subjects close their object
                                ' and print a separating comma.
                                If s = dtAssWise.Rows.Count - 1 Then
                                    Print(fileNum, "}")
                                    Print(fileNum, "]")
                                Else
                                    Print(fileNum, "}")
                                    Print(fileNum, ",")
                                End If
                                SubjectNameStatus = ""
                            Next
                        End If

                        ' These running totals are cleared after each trial so the next trial
                        ' starts from zero; conTotalmark is already reset after every row.
                        TermTotal = 0
                        TotalMax = 0
                        conTotalmark = 0
                        grandTotalMark = 0
                        divtotalMaxmark = 0

                    Next

                    ' Closes the student object opened before the trial loop; the fields of all
                    ' trials were printed inside it.
                    Print(fileNum, "}")

                End If
            Next

            ' Set once the loop ends whenever the gate query had rows, even if no individual
            ' student ended up with marks.
            IsjsonGenerated = 1
        Else
            IsjsonGenerated = 0
        End If

        ' Closes the top-level array. It runs on both branches of the gate, so an empty run still
        ' produces an opening and a closing bracket.
        Print(fileNum, "]")

        Finally
            ' Runs both on success and when an exception is thrown, releasing fileNum. An
            ' exception still reaches the caller, with IsjsonGenerated left at 0.
            FileClose(fileNum)
        End Try
    End Sub
End Class
