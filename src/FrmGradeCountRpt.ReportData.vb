' Builds the data for the grade-count report on this form. The filter controls are first read into
' SQL fragments. One of three nested queries then yields a row per student and subject (or trial)
' with its grade and a group student total. An outer query counts those grades per student, per
' course subject or per division and subject. In the cumulative-band case one query runs per grade
' and the rows are merged into DtRpt. Otherwise a single query runs at the end and its result
' becomes DtRpt.
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms

Partial Public Class FrmGradeCountRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every filter control and builds strQuery1 for the chosen data source. It then wraps
    ''' strQuery1 in a grouping query for the chosen report level and loads the rows into DtRpt
    ''' through getDataTable on conSchool.
    ''' </summary>
    Private Sub FillDTData()
        Dim strQuery1 As String = ""
        Dim strQuery2, StrQuery3, strGradeQuery As String
        ' Each criteria string starts as the always-true ' 1 = 1 ', so any filter can be appended
        ' as ' And ...' and the WHERE still parses when no filter is chosen. strCriteria tests
        ' columns of the inner TBL1 rows, StrCriteriaStud tests Students and Courses, and
        ' StrCriteriaGrade tests the outer FinalGradeQry rows.
        Dim strCriteria As String = " 1 = 1 "
        Dim StrCriteriaStud As String = " 1 = 1 "
        Dim StrCriteriaGrade As String = " 1 = 1 "
        ' Replaced, not appended, by the ConsiderPromotion = 'Y' test when ChkPromotionBased is
        ' checked. It forms the whole WHERE of the trial and term subject lists.
        Dim ConstPromotionCriteria As String = " 1 = 1 "
        ' Stays empty unless a grade is chosen and a nonzero count is typed. When set, it is
        ' appended right after the outer GROUP BY.
        Dim strHaving As String = ""
        ' GradeSlNo of the chosen grade. The at-or-above and at-or-below filters compare serial
        ' numbers, not GradeId.
        Dim xMinGradeSlNo As Integer = 0


        ' DtRpt is rebuilt on every call, so rows from a previous run never carry into the merges
        ' below; Str1 to Str5 are cleared at the same time.
        DtRpt = New DataTable
        Str1 = ""
        Str2 = ""
        Str3 = ""
        Str4 = ""
        Str5 = ""

        ' A SelectedValue of -9999 means this combo adds no condition. Otherwise its value is
        ' concatenated into the SQL text.
        If cboSection.SelectedValue <> -9999 Then
            StrCriteriaStud &= " And Courses.SectionID = " & cboSection.SelectedValue

        End If
        If cboCourse.SelectedValue <> -9999 Then
            StrCriteriaStud &= " And Students.CourseID = " & cboCourse.SelectedValue

        End If
        If CboDivison.SelectedValue <> -9999 Then
            StrCriteriaStud &= " And Students.DivisionID = " & CboDivison.SelectedValue

        End If
        ' The gender buttons count only while GrpGender is enabled. With neither button checked,
        ' no gender test is added.
        If GrpGender.Enabled = True Then
            If rbnMale.Checked = True Then
                StrCriteriaStud = StrCriteriaStud & " And Students.Gender ='M'"

            ElseIf rbnFemale.Checked = True Then
                StrCriteriaStud = StrCriteriaStud & " And Students.Gender ='F'"

            End If
        End If

        ' This Students filter is added only at student level. The similar TBL1.AdmissionNo test
        ' further down is added whenever a student is selected, at any level.
        If rbnStudent.Checked = True And CboStudent.SelectedValue <> -9999 Then
            StrCriteriaStud &= " And Students.AdmissionNo = " & CboStudent.SelectedValue

        End If

        If CboGrade.SelectedValue <> -9999 Then
            ' The chosen grade's serial number is fetched so the range filters below can compare
            ' positions in the grade order rather than ids.
            xMinGradeSlNo = getValue("USAGradeMaster", "GradeSlNo", "GradeId =" & CboGrade.SelectedValue, conSchool, Nothing)

            ' Equal matches the exact GradeId. GreaterE keeps serials at or below the chosen one,
            ' and LesserE keeps those at or above it. For example, a grade with GradeSlNo 3 gives
            ' <= 3 (serials 1, 2, 3) or >= 3.
            If rbnEqual.Checked = True Then
                StrCriteriaGrade &= " And GradeId = " & CboGrade.SelectedValue
            ElseIf rbnGreaterE.Checked = True Then
                StrCriteriaGrade = StrCriteriaGrade & " And FinalGradeQry.GradeSlNo <=" & xMinGradeSlNo
            ElseIf rbnLesserE.Checked = True Then
                StrCriteriaGrade = StrCriteriaGrade & " And GradeSlNo >= " & xMinGradeSlNo
            End If

            ' Filters the outer groups by how many grade rows each has. For example, BtnGradeno
            ' showing '>=' with txtGradeNo '2' keeps only groups with at least two matching
            ' grades. Val turns empty or non-numeric text into 0, which leaves strHaving empty.
            If (txtGradeNo.Visible And Val(txtGradeNo.Text) <> 0) Then
                If BtnGradeno.Text = "=" Then
                    strHaving = " Having Count(FinalGradeQry.GradeId) = " & Val(txtGradeNo.Text)
                ElseIf BtnGradeno.Text = ">=" Then
                    strHaving = " Having Count(FinalGradeQry.GradeId) >= " & Val(txtGradeNo.Text)
                ElseIf BtnGradeno.Text = "<=" Then
                    strHaving = " Having Count(FinalGradeQry.GradeId) <=" & Val(txtGradeNo.Text)
                End If
            End If
        Else
            ' With no grade chosen, the comparison is left without a right-hand value. The band
            ' loops below append each grade's GradeSlNo directly after StrCriteriaGrade, giving
            ' for example ' 1 = 1  And FinalGradeQry.GradeSlNo <=2'.
            If rbnGreaterE.Checked = True Then
                StrCriteriaGrade = StrCriteriaGrade & " And FinalGradeQry.GradeSlNo <="
            ElseIf rbnLesserE.Checked = True Then
                StrCriteriaGrade = StrCriteriaGrade & " And FinalGradeQry.GradeSlNo >= "
            End If
        End If

        ' Part and term use -99999 as their no-filter value, unlike the -9999 of the other combos.
        If CboPart.SelectedValue <> -99999 Then
            strCriteria &= " And TBL1.CoursePartId = " & CboPart.SelectedValue

        End If

        If cboTerm.SelectedValue <> -99999 Then
            strCriteria &= " And TBL1.TermId = " & cboTerm.SelectedValue

        End If

        If cboSubject.SelectedValue <> -9999 Then
            strCriteria &= " And TBL1.CourseSubjectId = " & cboSubject.SelectedValue

        End If
        ' Applied at every report level, so a selected student also narrows course and division
        ' counts.
        If CboStudent.SelectedValue <> -9999 Then
            strCriteria = strCriteria & " And TBL1.AdmissionNo = " & CboStudent.SelectedValue

        End If

        If ChkPromotionBased.Checked = True Then
            ConstPromotionCriteria = " USACourseSubjectAssessment.ConsiderPromotion = 'Y' "

        End If

        ' Three row sources are tested in this order: trial marks (assessment mode, or term mode
        ' when MainPartId differs from gcnstPart1Id), periodic assessment final marks, then term
        ' final grades. Because this first test also takes term mode, the last branch runs only
        ' when MainPartId equals gcnstPart1Id. Each branch leaves in strQuery1 one row per student
        ' and subject or trial, with GradeId, GradeName, GradeSlNo and TotStudents.
        If rbnAssess.Checked = True Or (rbnTerm.Checked = True And MainPartId <> gcnstPart1Id) Then
            ' The trial filter applies only in assessment mode. In term mode the same combo is
            ' ignored here.
            If CboAssessType.SelectedValue <> -9999 And rbnAssess.Checked Then
                strCriteria &= " And TBL1.TrialId = " & CboAssessType.SelectedValue
            End If



            ' Lists each course subject trial with its course, part, subject, term and order, one
            ' row per distinct combination. With ChkPromotionBased checked, only trials of
            ' assessments marked ConsiderPromotion = 'Y' are kept.
            Dim strTrialMarks As String = "Select USACourseSubjectTrial.CourseSubjectTrialId, " + _
                    "Courses.CourseID, USACoursePart.PartId, USACoursePart.CoursePartId, USASubjectMaster.SubjectName, " +
                    "USACourseSubject.CourseSubjectId, USACourseSubjectTrial.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, " + _
                    "USACourseSubjectTrial.TrialId, USASubjectMaster.ShortName, USACourseSubject.SlOrder" + vbNewLine +
                    "                    From USASubjectMaster INNER JOIN ((((Courses INNER JOIN USACoursePart ON Courses.CourseId = " +
                    "USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " +
                    "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " +
                    "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " +
                    "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" + vbNewLine +
                    "                    WHERE " & ConstPromotionCriteria & vbNewLine +
                    "                    GROUP BY USACourseSubjectTrial.CourseSubjectTrialId, Courses.CourseID, USACoursePart.PartId," +
                    "USACoursePart.CoursePartId, USASubjectMaster.SubjectName, USACourseSubject.CourseSubjectId, USACourseSubjectTrial.CourseSubjectAssessmentId, " +
                    "USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USASubjectMaster.ShortName, USACourseSubject.SlOrder"


            Dim strTrialMarkEntry, strTRIAL_STUDENT, strMarkEntry, strCountStudents As String
            Dim vGradeId As Integer = 0

            ' Gets the GradeId of the grade with Minpercentage 0 in the grading type of the
            ' selected course and part. It is substituted below for mark rows whose Attendance is
            ' 'A'.
            vGradeId = getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeId", "courseid = " & cboCourse.SelectedValue & " And Coursepartid =" & CboPart.SelectedValue & " And Minpercentage =0", Nothing, Nothing)

            ' Entered grades per student and trial. The iif runs in the database's SQL, while
            ' vGradeId is written into the text as a number.
            strTrialMarkEntry = "SELECT USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntryDet.AdmissionNo, " + _
                    "USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, USACourseSubjectTrial.TrialId,  " +
                    "iif(USATrialMarkEntryDet.Attendance ='A' ," & vGradeId & ",USATrialMarkEntryDet.GradeId) as GradeId" + vbNewLine +
                    "                    FROM (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = " +
                    "USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId"

            ' Pairs every student with every trial of the student's course, so a trial with no
            ' mark still yields a row.
            strTRIAL_STUDENT = "SELECT Students.AdmissionNo, TrailMark.CourseSubjectTrialId, TrailMark.CourseID, " +
                    "TrailMark.SubjectName, TrailMark.CourseSubjectId, TrailMark.CourseSubjectAssessmentId, TrailMark.TermId, " +
                    "TrailMark.TrialId, TrailMark.ShortName, TrailMark.SlOrder, TrailMark.PartId, TrailMark.CoursePartId" + vbNewLine +
                    "                    FROM Students INNER JOIN (" & strTrialMarks & ") As TrailMark ON Students.CourseID = TrailMark.CourseID"

            ' Left-joins expected trials to entered marks on student and trial. A missing entry
            ' leaves GradeId null, and Count(GradeId) in the outer queries skips nulls, so
            ' unmarked trials are not counted. The GROUP BY collapses duplicate rows for the same
            ' student, trial and grade.
            strMarkEntry = "SELECT USATRAIL_STUDENT.Students.AdmissionNo, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.CourseSubjectTrialId," +
                    " USATRAIL_STUDENT.TermId, USATRAIL_STUDENT.PartId, USATRAIL_STUDENT.CoursePartId,MarkEntry.GradeId, " +
                    "USATRAIL_STUDENT.CourseSubjectId, USATRAIL_STUDENT.SubjectName, USATRAIL_STUDENT.ShortName, USATRAIL_STUDENT.SlOrder" + vbNewLine +
                    "                    FROM (" & strTRIAL_STUDENT & ") As USATRAIL_STUDENT LEFT JOIN (" & strTrialMarkEntry & ") As MarkEntry " +
                    "ON (USATRAIL_STUDENT.AdmissionNo = MarkEntry.AdmissionNo) AND (USATRAIL_STUDENT.CourseSubjectTrialId = MarkEntry.CourseSubjectTrialId)" + vbNewLine +
                    "                    GROUP BY USATRAIL_STUDENT.Students.AdmissionNo, USATRAIL_STUDENT.TrialId, USATRAIL_STUDENT.CourseSubjectTrialId," +
                    " USATRAIL_STUDENT.TermId, USATRAIL_STUDENT.PartId, USATRAIL_STUDENT.CoursePartId,MarkEntry.GradeId, USATRAIL_STUDENT.CourseSubjectId, " +
                    "USATRAIL_STUDENT.SubjectName, USATRAIL_STUDENT.ShortName, USATRAIL_STUDENT.SlOrder"

            ' Counts students per report group, keyed by CourseID, DivisionID or AdmissionNo
            ' according to the level. At student level each student forms a group alone, so
            ' TotStudents is 1. Only students with a division who pass StrCriteriaStud are
            ' counted; two divisions of 30 and 25 give 30 and 25 in division mode.
            strCountStudents = "SELECT Count(Students.AdmissionNo) AS TotStudents, Students.CourseID, " & IIf(rbnCourse.Checked, "Students.CourseID", IIf(rbnDivision.Checked, "Students.DivisionID", "Students.AdmissionNo")) & " As ID" + vbNewLine +
                    "                    From Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID" + vbNewLine +
                    "                    WHERE DivisionId Is not null AND " & StrCriteriaStud & vbNewLine +
                    "                    Group By Students.CourseID, " & IIf(rbnCourse.Checked, "Students.CourseID", IIf(rbnDivision.Checked, "Students.DivisionID", "Students.AdmissionNo"))

            ' Join condition tying each student to the count row with the same key. It must use
            ' the same level choice as the IIf in strCountStudents.
            StrQuery3 = IIf(rbnCourse.Checked = True, " Students.CourseID = StudentsCount.ID ", IIf(rbnDivision.Checked = True, " Students.DivisionID = StudentsCount.ID ", " Students.AdmissionNo = StudentsCount.ID "))

            ' One row per student and trial. Students LEFT JOIN TBL1 keeps students with no trial
            ' rows. Divisions is an inner join, so students without a division drop out.
            ' USAGradeMaster adds the grade name and serial. Because strCriteria tests TBL1
            ' columns in the WHERE, unmatched rows fail it whenever a part, term, subject, trial
            ' or student filter is set.
            strQuery1 = "Select Students.AdmissionNo, Students.AdmissionNoActual, Students.Name, Students.GName, " +
                    "Students.ClassNo, Students.CourseID, Courses.Description As Course, Students.DivisionID, Divisions.Description As Division, TBL1.PartId, " +
                    "TBL1.CoursePartId, TBL1.TrialId, TBL1.CourseSubjectTrialId, TBL1.TermId, TBL1.GradeId, USAGradeMaster.GradeName, USAGradeMaster.GradeSlNo, " +
                    "TBL1.CourseSubjectId, TBL1.SubjectName, TBL1.ShortName, TBL1.SlOrder, StudentsCount.TotStudents" + vbNewLine +
                    "                    FROM (Courses INNER JOIN ((Divisions INNER JOIN (Students LEFT JOIN (" & strMarkEntry & ") As TBL1 ON Students.AdmissionNo =" +
                    " TBL1.AdmissionNo) ON (Divisions.DivisionID = Students.DivisionID) AND (Divisions.DivisionId = Students.DivisionId)) LEFT JOIN USAGradeMaster " +
                    "ON TBL1.GradeId = USAGradeMaster.GradeId) ON Courses.CourseID = Students.CourseID) INNER JOIN (" & strCountStudents & ") As StudentsCount" +
                    " ON  " & StrQuery3 & " " + vbNewLine +
                    "                    WHERE " & StrCriteriaStud & " AND " & strCriteria
        ElseIf rbnPeriAssess.Checked = True Then
            ' Here the assessment combo picks a periodic assessment and is tested against
            ' TBL1.PeriodicAssessmentId.
            If CboAssessType.SelectedValue <> -9999 Then
                strCriteria &= " And TBL1.PeriodicAssessmentId = " & CboAssessType.SelectedValue

            End If


            Dim strAssmntFinal, strAssmntDet, strPerAssmtStud As String

            ' Periodic assessment headers for the chosen assessment that have at least one detail
            ' row, one row per assessment, course and term. The combo value is written into the
            ' WHERE directly.
            Dim StrMaxMarkPer As String = _
                    "SELECT USACoursePeriodicAssessment.PeriodicAssessmentId, USACoursePeriodicAssessment.AssessmentId, USACoursePeriodicAssessment.CourseId, " +
                    "USACoursePeriodicAssessment.TermId" + vbNewLine +
                    "                    FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = " +
                    "USACoursePeriodicAssessmentDet.CoursePeriodicId" + vbNewLine +
                    "                    WHERE PeriodicAssessmentId = " & CboAssessType.SelectedValue & vbNewLine +
                    "                    GROUP BY USACoursePeriodicAssessment.PeriodicAssessmentId, USACoursePeriodicAssessment.AssessmentId," +
                    " USACoursePeriodicAssessment.CourseId, USACoursePeriodicAssessment.TermId"

            ' Course subjects whose subject assessment matches a header above and has at least one
            ' trial. ConsiderPromotion is in the GROUP BY so that the HAVING below can test it.
            strAssmntFinal = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, maxmark.AssessmentId, " +
                    "maxmark.TermId, maxmark.PeriodicAssessmentId, USACoursePart.CoursePartId, USACoursePart.PartId" + vbNewLine +
                    "                    FROM ((USACourseSubjectAssessment INNER JOIN (USACoursePart INNER JOIN  (" & StrMaxMarkPer & ") As  maxmark ON " +
                    "USACoursePart.CourseId = maxmark.CourseId) ON USACourseSubjectAssessment.AssessmentId = maxmark.AssessmentId) INNER JOIN " +
                    "USACourseSubject ON (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USACoursePart.CoursePartId = USACourseSubject.CoursePartId)) " +
                    "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" + vbNewLine +
                    "                    GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, maxmark.AssessmentId, maxmark.TermId, " +
                    "maxmark.PeriodicAssessmentId, USACoursePart.CoursePartId, USACoursePart.PartId, USACourseSubjectAssessment.ConsiderPromotion "

            ' In the other two sources a clear box means no promotion filter. Here the box instead
            ' chooses between 'Y' and 'N' subjects.
            If ChkPromotionBased.Checked = True Then
                strAssmntFinal &= " HAVING (((USACourseSubjectAssessment.ConsiderPromotion)='Y'))"
            Else
                strAssmntFinal &= " HAVING (((USACourseSubjectAssessment.ConsiderPromotion)='N'))"
            End If


            ' Every student paired with every qualifying subject of the student's course, giving
            ' the expected rows before marks are joined.
            strAssmntDet = "Select Students.AdmissionNo, usacourse.CourseId, usacourse.CourseSubjectId, usacourse.AssessmentId, " +
                    "usacourse.TermId, usacourse.PeriodicAssessmentId,usacourse.CoursePartId, usacourse.PartId" + vbNewLine +
                    "                    FROM Students INNER JOIN (" & strAssmntFinal & ") As usacourse ON Students.CourseID = usacourse.CourseId"

            ' Final periodic-assessment grade per student and subject. TotalGradeId is renamed
            ' GradeId so the outer queries treat it like a trial grade.
            strPerAssmtStud = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USAPeriodicAssessmentFinalMark.AdmissionNo, " +
                    "USAPeriodicAssessmentFinalMark.TotalGradeId as GradeId, USAPeriodicAssessmentFinal.PeriodicAssessmentId, USAPeriodicAssessmentFinal.TermId" + vbNewLine +
                    "                    FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN" +
                    " USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) INNER JOIN " +
                    "USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN " +
                    "USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId" + vbNewLine +
                    "                    where USAPeriodicAssessmentFinal.PeriodicAssessmentId =  " & CboAssessType.SelectedValue & vbNewLine +
                    "                    GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USAPeriodicAssessmentFinalMark.AdmissionNo, " +
                    "USAPeriodicAssessmentFinalMark.TotalGradeId, USAPeriodicAssessmentFinal.PeriodicAssessmentId, USAPeriodicAssessmentFinal.TermId"

            ' Expected rows left-joined to final marks on term, subject, student and assessment,
            ' with subject names and SlOrder added. A missing mark leaves GradeId null.
            Dim strTRIAL_STUDENT As String = "SELECT usastudents.AdmissionNo, usastudents.PeriodicAssessmentId, usastudents.TermId, " +
                    "mark.GradeId, usastudents.CourseSubjectId,USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubject.SlOrder," +
                    "usastudents.CoursePartId, usastudents.PartId" + vbNewLine +
                    "                    From USASubjectMaster INNER Join (((" & strAssmntDet & ") As usastudents LEFT Join (" & strPerAssmtStud &
                    ") As mark On (usastudents.TermId = mark.TermId) And (usastudents.CourseSubjectId = mark.CourseSubjectId) And " +
                    "(usastudents.AdmissionNo = mark.AdmissionNo) And (usastudents.PeriodicAssessmentId = mark.PeriodicAssessmentId)) INNER Join USACourseSubject " +
                    "On usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" + vbNewLine +
                    "                    Group By usastudents.AdmissionNo, usastudents.PeriodicAssessmentId, usastudents.TermId, mark.GradeId, " +
                    "usastudents.CourseSubjectId,USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubject.SlOrder,usastudents.CoursePartId, usastudents.PartId"

            ' Same per-group student count as the trial branch. Its key column must match
            ' StrQuery3 below.
            Dim strCountStudents As String = "SELECT Count(Students.AdmissionNo) AS TotStudents, Students.CourseID, " & IIf(rbnCourse.Checked, "Students.CourseID", IIf(rbnDivision.Checked, "Students.DivisionID", "Students.AdmissionNo")) & " As ID" + vbNewLine +
                    "                    From Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID" + vbNewLine +
                    "                    WHERE DivisionId Is not null AND " & StrCriteriaStud & vbNewLine +
                    "                    Group By Students.CourseID, " & IIf(rbnCourse.Checked, "Students.CourseID", IIf(rbnDivision.Checked, "Students.DivisionID", "Students.AdmissionNo"))

            StrQuery3 = IIf(rbnCourse.Checked = True, " Students.CourseID = StudentsCount.ID ", IIf(rbnDivision.Checked = True, " Students.DivisionID = StudentsCount.ID ", " Students.AdmissionNo = StudentsCount.ID "))


            ' Same shape as the trial branch's strQuery1, with PeriodicAssessmentId in place of
            ' the trial columns. The grouping queries below read only columns common to both.
            strQuery1 = "Select Students.AdmissionNo, Students.AdmissionNoActual, Students.Name, Students.GName, Students.ClassNo, Students.CourseID, " +
                    "Courses.Description As Course, Students.DivisionID, Divisions.Description As Division, TBL1.PeriodicAssessmentId, TBL1.PartId, " +
                    "TBL1.CoursePartId, TBL1.TermId, TBL1.GradeId, USAGradeMaster.GradeName, USAGradeMaster.GradeSlNo, " +
                    "TBL1.CourseSubjectId, TBL1.SubjectName, TBL1.ShortName, TBL1.SlOrder, StudentsCount.TotStudents" + vbNewLine +
                    "                    FROM (Courses INNER JOIN ((Divisions INNER JOIN (Students LEFT JOIN (" & strTRIAL_STUDENT & ") As TBL1 ON " +
                    "Students.AdmissionNo = TBL1.AdmissionNo) ON (Divisions.DivisionID = Students.DivisionID) AND (Divisions.DivisionId = Students.DivisionId)) LEFT JOIN " +
                    "USAGradeMaster ON TBL1.GradeId = USAGradeMaster.GradeId) ON Courses.CourseID = Students.CourseID) INNER JOIN (" & strCountStudents & ") As StudentsCount" +
                    " ON  " & StrQuery3 & vbNewLine +
                    "                    WHERE " & StrCriteriaStud & " AND " & strCriteria

        ElseIf rbnTerm.Checked = True Then
            ' Term final grades, reached only in term mode when MainPartId equals gcnstPart1Id.
            Dim strCountStudents, strAssmntDet, strTermAssmnt, strTermMark As String

            ' Subject assessments that have a final setting with detail rows, one row per course,
            ' subject, term, assessment and part, filtered by ConstPromotionCriteria.
            Dim strAssmntFinal As String = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalSetting.CourseSubjectAssessmentId, USACourseFinalSetting.TermId, USACourseSubjectAssessment.AssessmentId,USACoursePart.CoursePartId, USACoursePart.PartId" + vbNewLine +
"                    FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" + vbNewLine +
"                    WHERE " & ConstPromotionCriteria & vbNewLine +
"                    GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalSetting.CourseSubjectAssessmentId, USACourseFinalSetting.TermId, USACourseSubjectAssessment.AssessmentId, USACoursePart.CoursePartId, USACoursePart.PartId"

            ' Re-joins those settings to the course's subjects and assessments, so each row
            ' carries course, subject, term, assessment and part once.
            strTermAssmnt = "Select USACoursePart.CourseId, USACourseSubject.CourseSubjectId, Term_maxmark.TermId, Term_maxmark.AssessmentId, Term_maxmark.CoursePartId, Term_maxmark.PartId" + vbNewLine +
"                    From USACourseSubjectAssessment INNER JOIN (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (" + strAssmntFinal +
") As Term_maxmark ON USACourseSubject.CourseSubjectId = Term_maxmark.CourseSubjectId) ON (USACoursePart.CoursePartId = USACourseSubject.CoursePartId) AND (USACoursePart.CourseId = Term_maxmark.CourseId)) ON " +
"(USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) AND (USACourseSubjectAssessment.AssessmentId = Term_maxmark.AssessmentId)" + vbNewLine +
"                    GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, Term_maxmark.TermId, Term_maxmark.AssessmentId,Term_maxmark.CoursePartId, Term_maxmark.PartId"

            ' Every student paired with every term assessment of the student's course.
            strAssmntDet = "SELECT Students.AdmissionNo, Term_usaCourse.CourseId, Term_usaCourse.CourseSubjectId, Term_usaCourse.AssessmentId, " +
                        "Term_usaCourse.TermId,Term_usaCourse.CoursePartId, Term_usaCourse.PartId" + vbNewLine +
                        "                    FROM Students INNER JOIN (" & strTermAssmnt & ") as Term_usaCourse ON Students.CourseID = Term_usaCourse.CourseId"

            ' Recorded term grade per student, subject, assessment and term, read through the
            ' final overall, term and assessment tables.
            strTermMark = "SELECT USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermGradeId, " +
    "USACourseFinalAssessment.AssessmentId, USACourseFinalTerm.TermId" + vbNewLine +
    "                    FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId" + vbNewLine +
    "                    GROUP BY USACoursePart.CourseId, USACourseSubject.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermGradeId, " +
    "USACourseFinalAssessment.AssessmentId, USACourseFinalTerm.TermId"

            ' Expected rows left-joined to recorded term grades on student, subject, assessment
            ' and term. TermGradeId becomes GradeId and stays null when nothing was recorded.
            Dim strTRIAL_STUDENT As String = "Select Term_usastudents.AdmissionNo, Term_usastudents.TermId, Term_mark.TermGradeId as GradeId," +
                "Term_usastudents.CourseSubjectId,USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubject.SlOrder,Term_usastudents.CoursePartId, Term_usastudents.PartId" + vbNewLine +
                "                    From USASubjectMaster INNER Join (((" + vbNewLine +
                "                    " & strAssmntDet & vbNewLine +
                "                    ) As Term_usastudents LEFT JOIN (" + vbNewLine +
                "                    " & strTermMark & vbNewLine +
                "                    ) As Term_mark On (Term_usastudents.AdmissionNo = Term_mark.AdmissionNo) And (Term_usastudents.CourseSubjectId = Term_mark.CourseSubjectId) " +
                "And (Term_usastudents.AssessmentId = Term_mark.AssessmentId) And (Term_usastudents.TermId = Term_mark.TermId)) INNER JOIN USACourseSubject " +
                "On Term_usastudents.CourseSubjectId = USACourseSubject.CourseSubjectId) On USASubjectMaster.SubjectId = USACourseSubject.SubjectId" + vbNewLine +
                "                    GROUP BY Term_usastudents.AdmissionNo, Term_usastudents.TermId, Term_mark.TermGradeId, " +
                "Term_usastudents.CourseSubjectId,USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USACourseSubject.SlOrder ,Term_usastudents.CoursePartId, Term_usastudents.PartId"


            strCountStudents = "SELECT Count(Students.AdmissionNo) AS TotStudents, Students.CourseID, " & IIf(rbnCourse.Checked, "Students.CourseID", IIf(rbnDivision.Checked, "Students.DivisionID", "Students.AdmissionNo")) & " as ID" + vbNewLine +
                "                    From Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID" + vbNewLine +
                "                    WHERE DivisionId Is not null AND " & StrCriteriaStud & vbNewLine +
                "                    Group By Students.CourseID, " & IIf(rbnCourse.Checked, "Students.CourseID", IIf(rbnDivision.Checked, "Students.DivisionID", "Students.AdmissionNo"))

            StrQuery3 = IIf(rbnCourse.Checked = True, " Students.CourseID = StudentsCount.ID ", IIf(rbnDivision.Checked = True, " Students.DivisionID = StudentsCount.ID ", " Students.AdmissionNo = StudentsCount.ID "))
            ' Same shape as the other branches' strQuery1, ending with ORDER BY TBL1.SlOrder.
            strQuery1 = "Select Students.AdmissionNo, Students.AdmissionNoActual, Students.Name, Students.GName, Students.ClassNo, Students.CourseID, Courses.Description As Course, " +
                    "Students.DivisionID, Divisions.Description As Division, TBL1.PartId, TBL1.CoursePartId, TBL1.TermId, TBL1.GradeId, USAGradeMaster.GradeName, " +
                    "USAGradeMaster.GradeSlNo, TBL1.CourseSubjectId, TBL1.SubjectName, TBL1.ShortName, TBL1.SlOrder, StudentsCount.TotStudents" + vbNewLine +
                    "                    FROM (Courses INNER JOIN ((Divisions INNER JOIN (Students LEFT JOIN (" & strTRIAL_STUDENT & ") As TBL1 ON Students.AdmissionNo" +
                    " = TBL1.AdmissionNo) ON (Divisions.DivisionID = Students.DivisionID) AND (Divisions.DivisionId = Students.DivisionId)) LEFT JOIN USAGradeMaster" +
                    " ON TBL1.GradeId = USAGradeMaster.GradeId) ON Courses.CourseID = Students.CourseID) INNER JOIN (" & strCountStudents & ") As StudentsCount" +
                    " ON  " & StrQuery3 & vbNewLine +
                    "                    WHERE " & StrCriteriaStud & " AND " & strCriteria & "  ORDER BY TBL1.SlOrder"
        End If

        ' Pieces spliced into the outer queries. StrGroupCond1 adds GROUP BY columns,
        ' StrGroupCond2 is the prefix for band labels, and StrGroupCond3 adds SELECT columns.
        Dim StrGroupCond1 As String = ""
        Dim StrGroupCond2 As String = ""
        Dim StrGroupCond3 As String = ""

        ' For a range, the label prefix follows the radio button and rows are not grouped by
        ' grade. The '>= ' prefix ends in a space, while '<=' does not.
        If rbnEqual.Checked = False Then
            StrGroupCond1 = ""
            If rbnGreaterE.Checked = True Then
                StrGroupCond2 = ">= "
            Else
                StrGroupCond2 = "<="

            End If


            If CboGrade.SelectedValue <> -9999 Then
                ' With a grade chosen, the whole range becomes one output row labelled with the
                ' prefix and the combo text, quotes doubled for the SQL literal. For example,
                ' GreaterE with grade text B and value 7 gives ,'>= B' As GradeName, 7 As GradeId.
                StrGroupCond3 = ",'" & StrGroupCond2 & Replace(CboGrade.Text, "'", "''") & "' As GradeName, " & CboGrade.SelectedValue & " As GradeId"
            End If
        Else
            ' Equal mode groups and selects by the actual grade columns, so each grade gets its
            ' own count row.
            StrGroupCond1 = ", FinalGradeQry.GradeId, FinalGradeQry.GradeName, FinalGradeQry.GradeSlNo"
            StrGroupCond3 = StrGroupCond1

        End If


        ' Chooses the output level: per student, per course subject, or per division and subject.
        ' Each level has a cumulative-band path, used when a range is chosen with no grade, and a
        ' single-query path otherwise.
        If rbnStudent.Checked = True Then
            ' Cumulative path: produces one band for each grade present in the data.
            If rbnEqual.Checked = False And CboGrade.SelectedValue = -9999 Then
                ' First pass: how many rows of each grade each student has.
                strGradeQuery = "SELECT A.AdmissionNo, A.AdmissionNoActual, A.Name, A.ClassNo, " +
                        "Count(A.GradeId) AS CountGrade, A.GradeId, A.GradeName, A.GradeSlNo" + vbNewLine +
                        "                    FROM (" & strQuery1 & ") as  A" + vbNewLine +
                        "                    GROUP BY A.AdmissionNo, A.AdmissionNoActual, A.Name, A.ClassNo, A.GradeId, A.GradeName, A.GradeSlNo"

                ' The distinct grades are sorted by GradeSlNo, so bands are built and merged in
                ' grade order.
                Dim PDT As DataTable = getDataTable(strGradeQuery, conSchool, Nothing)
                Dim GradeDT As New DataTable
                Dim ResultDT As New DataTable
                GradeDT = PDT.DefaultView.ToTable(True, New String() {"GradeSlNo", "GradeId", "GradeName"})
                GradeDT.DefaultView.Sort = "GradeSlNo ASC"
                GradeDT = GradeDT.DefaultView.ToTable()

                If GradeDT IsNot Nothing Then
                    For index As Integer = 0 To GradeDT.Rows.Count - 1
                        ' Column 0 is GradeSlNo. A null there comes from rows with no mark and is
                        ' skipped.
                        If Not IsDBNull(GradeDT.Rows(index)(0)) Then
                            ' Sums the first-pass counts over every grade on the chosen side of
                            ' this one, labelled for example '>= B', with GradeId holding this
                            ' grade's GradeSlNo. For serials 1, 2, 3 counted 4, 6, 2, GreaterE
                            ' gives 4, 10, 12 and LesserE gives 12, 8, 2. StrGroupCond1,
                            ' StrGroupCond3 and strHaving are all empty on this path.
                            strQuery2 = "SELECT FinalGradeQry.AdmissionNo, FinalGradeQry.AdmissionNoActual, FinalGradeQry.Name, FinalGradeQry.ClassNo ,'" & StrGroupCond2 & GradeDT.Rows(index)("GradeName") & "' As GradeName," &
                                    GradeDT.Rows(index)("GradeSlNo") & " As GradeId,  Sum(CInt(FinalGradeQry.CountGrade)) AS Count_Grade" & StrGroupCond3 & vbNewLine +
                                    "                                FROM (" & strGradeQuery & ") as  FinalGradeQry" + vbNewLine +
                                    "                                WHERE  " & StrCriteriaGrade & GradeDT.Rows(index)("GradeSlNo") & vbNewLine +
                                    "                                GROUP BY FinalGradeQry.AdmissionNo, FinalGradeQry.AdmissionNoActual, FinalGradeQry.Name, FinalGradeQry.ClassNo" & StrGroupCond1 & vbNewLine +
                                    "                                " & strHaving
                            ' Each band's rows are added to ResultDT; the first merge gives it its
                            ' columns.
                            ResultDT.Merge(getDataTable(strQuery2, conSchool, Nothing))
                        End If
                    Next
                    ' strQuery2 is cleared after the merge so the final load does not replace
                    ' DtRpt with only the last band.
                    DtRpt.Merge(ResultDT)
                    strQuery2 = ""
                End If
            Else
                ' Single-query path: counts non-null GradeIds per student, split per grade in
                ' Equal mode, after applying StrCriteriaGrade and strHaving.
                strQuery2 = "SELECT FinalGradeQry.AdmissionNo, FinalGradeQry.AdmissionNoActual, FinalGradeQry.Name, FinalGradeQry.ClassNo, " +
                        "Count(FinalGradeQry.GradeId) AS Count_Grade" & StrGroupCond3 & vbNewLine +
                        "                    FROM (" & strQuery1 & ") as  FinalGradeQry" + vbNewLine +
                        "                    WHERE " & StrCriteriaGrade & vbNewLine +
                        "                    GROUP BY FinalGradeQry.AdmissionNo, FinalGradeQry.AdmissionNoActual, FinalGradeQry.Name, FinalGradeQry.ClassNo" & StrGroupCond1 & vbNewLine +
                        "                    " & strHaving

            End If

        ElseIf rbnCourse.Checked = True Then
            ' Same cumulative scheme as the student level, grouped by course subject, with
            ' TotStudents carried as TotalStudents and rows ordered by SlOrder.
            If rbnEqual.Checked = False And CboGrade.SelectedValue = -9999 Then
                strGradeQuery = "SELECT A.CourseSubjectId, A.SubjectName, A.TotStudents as TotalStudents, A.GradeId, A.GradeName, A.GradeSlNo, " +
                        "Count(A.GradeId) AS CountGrade, A.SlOrder" + vbNewLine +
                        "                    FROM (" & strQuery1 & ") as  A" + vbNewLine +
                        "                    GROUP BY A.CourseSubjectId, A.SubjectName, A.TotStudents, A.GradeId, A.GradeName, A.GradeSlNo, A.SlOrder" + vbNewLine +
                        "                    ORDER BY A.SlOrder"

                Dim PDT As DataTable = getDataTable(strGradeQuery, conSchool, Nothing)
                Dim GradeDT As New DataTable
                Dim ResultDT As New DataTable
                GradeDT = PDT.DefaultView.ToTable(True, New String() {"GradeSlNo", "GradeId", "GradeName"})
                GradeDT.DefaultView.Sort = "GradeSlNo ASC"
                GradeDT = GradeDT.DefaultView.ToTable()

                If GradeDT IsNot Nothing Then
                    For index As Integer = 0 To GradeDT.Rows.Count - 1
                        If Not IsDBNull(GradeDT.Rows(index)(0)) Then
                            ' Band query per grade for course subjects. It keeps TotalStudents so
                            ' each band count sits beside its group's student total.
                            strQuery2 = "SELECT FinalGradeQry.CourseSubjectId, FinalGradeQry.SubjectName, FinalGradeQry.TotalStudents,'" & StrGroupCond2 & GradeDT.Rows(index)("GradeName") & "' As GradeName," &
                                    GradeDT.Rows(index)("GradeSlNo") & " As GradeId,  Sum(CInt(FinalGradeQry.CountGrade)) AS Count_Grade" & StrGroupCond3 & ", FinalGradeQry.SlOrder" + vbNewLine +
                                    "                            FROM (" & strGradeQuery & ") as  FinalGradeQry" + vbNewLine +
                                    "                            WHERE  " & StrCriteriaGrade & GradeDT.Rows(index)("GradeSlNo") & vbNewLine +
                                    "                            GROUP BY FinalGradeQry.CourseSubjectId, FinalGradeQry.SubjectName, FinalGradeQry.TotalStudents" & StrGroupCond1 & ", FinalGradeQry.SlOrder" + vbNewLine +
                                    "                            " & strHaving & "ORDER BY FinalGradeQry.SlOrder"
                            ResultDT.Merge(getDataTable(strQuery2, conSchool, Nothing))
                        End If
                    Next
                    DtRpt.Merge(ResultDT)
                    strQuery2 = ""
                End If

            Else

                ' Count per course subject, with TotalStudents from the group count. strHaving is
                ' placed just before the ORDER BY.
                strQuery2 = "SELECT FinalGradeQry.CourseSubjectId, FinalGradeQry.SubjectName, FinalGradeQry.TotStudents as TotalStudents, " +
                        "Count(FinalGradeQry.GradeId) AS Count_Grade" & StrGroupCond3 & ", FinalGradeQry.SlOrder" + vbNewLine +
                        "                    FROM (" & strQuery1 & ") as  FinalGradeQry" + vbNewLine +
                        "                    WHERE " & StrCriteriaGrade & vbNewLine +
                        "                    GROUP BY FinalGradeQry.CourseSubjectId, FinalGradeQry.SubjectName, FinalGradeQry.TotStudents" & StrGroupCond1 & ", " +
                        "FinalGradeQry.SlOrder" + vbNewLine +
                        "                    " & strHaving & "ORDER BY FinalGradeQry.SlOrder"

            End If
        ElseIf rbnDivision.Checked = True Then
            ' Division level: works like the course level but is also keyed by DivisionID and
            ' Division.
            If rbnEqual.Checked = False And CboGrade.SelectedValue = -9999 Then
                strGradeQuery = "SELECT A.DivisionID, A.Division, A.CourseSubjectId, A.SubjectName, A.TotStudents as TotalStudents, A.GradeId, " +
                        "A.GradeName, A.GradeSlNo, Count(A.GradeId) AS CountGrade, A.SlOrder" + vbNewLine +
                        "                    FROM (" & strQuery1 & ") as  A" + vbNewLine +
                        "                    GROUP BY A.DivisionID, A.Division,A.CourseSubjectId, A.SubjectName, A.TotStudents, A.GradeId, A.GradeName, A.GradeSlNo, A.SlOrder" + vbNewLine +
                        "                    ORDER BY A.SlOrder"

                Dim PDT As DataTable = getDataTable(strGradeQuery, conSchool, Nothing)
                Dim GradeDT As New DataTable
                Dim ResultDT As New DataTable
                GradeDT = PDT.DefaultView.ToTable(True, New String() {"GradeSlNo", "GradeId", "GradeName"})
                GradeDT.DefaultView.Sort = "GradeSlNo ASC"
                GradeDT = GradeDT.DefaultView.ToTable()

                If GradeDT IsNot Nothing Then
                    For index As Integer = 0 To GradeDT.Rows.Count - 1
                        If Not IsDBNull(GradeDT.Rows(index)(0)) Then
                            strQuery2 = "SELECT FinalGradeQry.DivisionID, FinalGradeQry.Division, FinalGradeQry.CourseSubjectId, FinalGradeQry.SubjectName, FinalGradeQry.TotalStudents,'" & StrGroupCond2 & GradeDT.Rows(index)("GradeName") & "' As GradeName," &
                                    GradeDT.Rows(index)("GradeSlNo") & " As GradeId,  Sum(CInt(FinalGradeQry.CountGrade)) AS Count_Grade" & StrGroupCond3 & ", FinalGradeQry.SlOrder" + vbNewLine +
                                    "                            FROM (" & strGradeQuery & ") as  FinalGradeQry" + vbNewLine +
                                    "                            WHERE  " & StrCriteriaGrade & GradeDT.Rows(index)("GradeSlNo") & vbNewLine +
                                    "                            GROUP BY FinalGradeQry.DivisionID, FinalGradeQry.Division, FinalGradeQry.CourseSubjectId, FinalGradeQry.SubjectName, FinalGradeQry.TotalStudents" & StrGroupCond1 & ", FinalGradeQry.SlOrder" + vbNewLine +
                                    "                            " & strHaving & "  ORDER BY FinalGradeQry.SlOrder"
                            ResultDT.Merge(getDataTable(strQuery2, conSchool, Nothing))
                        End If
                    Next
                    DtRpt.Merge(ResultDT)
                    strQuery2 = ""
                End If

            Else
                ' Count per division and subject, using the same filters as the other single-query
                ' paths.
                strQuery2 = "SELECT FinalGradeQry.DivisionID, FinalGradeQry.Division, FinalGradeQry.CourseSubjectId, FinalGradeQry.SubjectName, " +
                        "FinalGradeQry.TotStudents as TotalStudents, Count(FinalGradeQry.GradeId) AS Count_Grade" & StrGroupCond3 & ", FinalGradeQry.SlOrder" + vbNewLine +
                        "                    FROM (" & strQuery1 & ") as  FinalGradeQry" + vbNewLine +
                        "                    WHERE " & StrCriteriaGrade & vbNewLine +
                        "                    GROUP BY FinalGradeQry.DivisionID, FinalGradeQry.Division , FinalGradeQry.SlOrder, FinalGradeQry.CourseSubjectId, " +
                        "FinalGradeQry.SubjectName, FinalGradeQry.TotStudents" & StrGroupCond1 & ", FinalGradeQry.SlOrder" + vbNewLine +
                        "                    " & strHaving & "ORDER BY FinalGradeQry.SlOrder"
            End If
        End If

        ' Only the single-query paths leave strQuery2 set, and their result replaces DtRpt. After
        ' a cumulative path strQuery2 is empty, so the merged rows stay.
        If strQuery2 <> "" Then
            DtRpt = getDataTable(strQuery2, conSchool, Nothing)
        End If

    End Sub


End Class
