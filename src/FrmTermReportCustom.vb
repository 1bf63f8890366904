' Builds a detailed term report of student marks for a chosen course, division, term, subject and
' assessment type, and shows it in a ReportViewer. Choices cascade: picking a course refills the
' division, subject, term and assessment lists, and later picks refill the assessment list, with
' each change hiding the last report. On View, isValidView checks the combos, FillDTData builds
' one large query from several subqueries and stores its result in dtRpt, and viewReport checks
' that data and passes it to ViewRpt with header parameters. The combo values -99999 and -9999 are
' tested throughout to decide which filters and header lines apply.
Imports System.Data.SqlClient
Imports Microsoft.Reporting.WinForms

Public Class FrmTermReportCustom
    ''' <summary>
    ''' Result of the last FillDTData call, read only by viewReport; it is Nothing until a query has
    ''' run and is replaced on every View.
    ''' </summary>
    Dim dtRpt As DataTable
    ''' <summary>
    ''' True only while init runs from the Load handler, and reset to False as soon as init returns.
    ''' </summary>
    Dim LoadFlag As Boolean
    ''' <summary>
    ''' The title icon is set first, then refreshForm fills every combo, so the form is populated
    ''' before the Load handler moves focus to cboCourse.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()

    End Sub
    Private Sub initForm()
        showTitleIcon(Me)
    End Sub
    ''' <summary>
    ''' Shared by first load and the Refresh button, so both leave the same state: combos refilled
    ''' from scratch, the report hidden and the admission-number box unticked.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        rvTermReportCustom.Visible = False
        chkShowAdmissionNo.Checked = False
    End Sub

    ''' <summary>
    ''' Course is filled first because fillSubject and FillAssessmentType, called at the end, branch
    ''' on cboCourse.SelectedValue; division and term are filled with a false condition so they list
    ''' no table rows until a course is picked.
    ''' </summary>
    Private Sub initCombo(Optional ByVal wMsg As String = "")
        ' Clearing DataSource before each refill detaches the old binding so ucboFillBySort can
        ' bind a fresh list.
        cboCourse.DataSource = Nothing
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)

        CboDivison.DataSource = Nothing
        ' "1=2" is never true, so no division rows are read here; fillDivision supplies real rows
        ' once a course is chosen.
        ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivison, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        cboTerm.DataSource = Nothing
        ucboFillBySort("USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId Where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)

        fillSubject()
        FillAssessmentType()
    End Sub
    ''' <summary>
    ''' Runs validation, then FillDTData, then three data checks, each stopping with a message, and
    ''' only then builds the parameter table and shows the viewer; the viewer stays hidden on every
    ''' early exit.
    ''' </summary>
    Private Sub viewReport()
        Dim dtRptNew As New DataTable
        Dim hParam1 As New Hashtable

        rvTermReportCustom.Visible = False
        ' Validation runs first so FillDTData never builds its query with the -99999 value in a
        ' course, division, term, subject or assessment filter.
        If isValidView() = False Then Exit Sub

        FillDTData()
        ' A failed query (Nothing) and an empty result give the same message, so the user cannot
        ' tell the two apart from here.
        If Not dtRpt Is Nothing Then
            If dtRpt.Rows.Count = 0 Then
                uMsgE("No Data In Specified Condition") : Exit Sub
            End If
        Else
            uMsgE("No Data In Specified Condition") : Exit Sub
        End If

        ' Mark is text in the result (built with CStr), so it is compared with the string '0'. The
        ' match is only a gate: rows are not removed, and the report still gets every row. For
        ' example, if every row's Mark is '0', the user sees the message and no report.
        Dim CondSql = "Mark <> '0'"
        Dim drResult = dtRpt.Select(CondSql)

        If drResult.Length = 0 Then
            uMsgE("No Data In Specified Condition") : Exit Sub
        End If


        Dim StrRptName = "Term Report - Detailed"
        ' DataTable is a reference type, so dtRptNew now refers to the same table as dtRpt; the
        ' earlier New DataTable is no longer used.
        dtRptNew = dtRpt

        ' Row count is already known to be above zero here, from the check after FillDTData.
        If dtRptNew.Rows.Count > 0 Then

            ' Hashtable.Add throws on a repeated key, so each parameter name must be added exactly
            ' once along any path through this block.
            hParam1.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            hParam1.Add("StrPlace", gSchoolPlace)
            hParam1.Add("StrRptName", StrRptName)


            ' Course, division and term captions are added only when the combo holds neither
            ' sentinel; otherwise the key is left out of the table altogether.
            If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> -9999 Then
                hParam1.Add("StrCourse", cboCourse.Text)
            End If

            If CboDivison.SelectedValue <> -99999 And CboDivison.SelectedValue <> -9999 Then
                hParam1.Add("StrDivision", CboDivison.Text)
            End If

            If cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue <> -9999 Then
                hParam1.Add("StrTerm", cboTerm.Text)
            End If

            ' Each string stays empty when its combo holds a sentinel; otherwise it carries a
            ' fixed label followed by the combo text.
            Dim StrSubject As String = ""
            Dim StrAssessmentType As String = ""

            If cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 Then
                StrSubject = "Subject                : " & cboSubject.Text
            End If

            If CboAssessType.SelectedValue <> -99999 And CboAssessType.SelectedValue <> -9999 Then
                StrAssessmentType = "Assessment Type : " & CboAssessType.Text
            End If

            ' The two lines are packed so the first slot is filled first. For example, with only
            ' an assessment chosen, StrSubject receives "Assessment Type : " plus its name and
            ' StrAssessmentType is empty; with both chosen, each goes to its own key.
            If StrSubject = "" And StrAssessmentType = "" Then
                hParam1.Add("StrSubject", "")
                hParam1.Add("StrAssessmentType", "")
            ElseIf StrSubject <> "" And StrAssessmentType <> "" Then
                hParam1.Add("StrSubject", StrSubject)
                hParam1.Add("StrAssessmentType", StrAssessmentType)
            ElseIf StrSubject = "" And StrAssessmentType <> "" Then
                hParam1.Add("StrSubject", StrAssessmentType)
                hParam1.Add("StrAssessmentType", "")
            ElseIf StrSubject <> "" And StrAssessmentType = "" Then
                hParam1.Add("StrSubject", StrSubject)
                hParam1.Add("StrAssessmentType", "")
            End If

            ' Always the unshifted assessment line, so the report can reach the assessment text
            ' whether or not it moved into the subject slot above.
            hParam1.Add("StrAssessmentType_Duplicate", StrAssessmentType)

            ' Passed as 1 or 0, not as a Boolean, so the report gets the checkbox state as a
            ' number.
            If chkShowAdmissionNo.Checked = True Then
                hParam1.Add("IntAdmissionNo", 1)
            Else
                hParam1.Add("IntAdmissionNo", 0)
            End If

            ' The viewer is shown just before loading; any later change to a combo or the checkbox
            ' hides it again.
            rvTermReportCustom.Visible = True

            ViewRpt(rvTermReportCustom, dtRptNew, "dsTermReportCustomRpt", "rdlcTermReportDetailed.rdlc", hParam1)
        Else
            uMsgE("No Data for Specified Condition")

        End If

    End Sub

    ''' <summary>
    ''' Builds two matching filter strings, SqlQryCond for the outer query's AllStudents alias and
    ''' SqlQryCond_USACoursePart for the inner queries' base tables. Every filter added to one must
    ''' be added to the other. For course 5, division 12, term 3, subject -9999 and assessment 7,
    ''' the outer filter ends "CourseId = 5 And AllStudents.DivisionID = 12 And AllStudents.TermId =
    ''' 3 And AllStudents.AssessmentId = 7", with no subject clause.
    ''' </summary>
    Private Sub FillDTData()

        ' Course, division and term are always filtered, because viewReport only calls this after
        ' isValidView has turned away -99999 for them.
        Dim SqlQryCond As String = "AllStudents.PartId = " & gcnstPart1Id & " And AllStudents.CourseId = " & cboCourse.SelectedValue
        Dim SqlQryCond_USACoursePart As String = "USACoursePart.PartId = " & gcnstPart1Id & " And Divisions.CourseID = " & cboCourse.SelectedValue

        SqlQryCond = SqlQryCond & " And AllStudents.DivisionID = " & CboDivison.SelectedValue
        SqlQryCond_USACoursePart = SqlQryCond_USACoursePart & " And Divisions.DivisionID = " & CboDivison.SelectedValue

        SqlQryCond = SqlQryCond & " And AllStudents.TermId = " & cboTerm.SelectedValue
        SqlQryCond_USACoursePart = SqlQryCond_USACoursePart & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue


        ' Only -9999 needs testing: the -99999 value was already turned away by isValidView, so a
        ' -9999 subject leaves out the subject clause and covers every subject.
        If cboSubject.SelectedValue <> -9999 Then
            SqlQryCond = SqlQryCond & " And AllStudents.CourseSubjectId = " & cboSubject.SelectedValue
            SqlQryCond_USACoursePart = SqlQryCond_USACoursePart & " And USACourseSubject.CourseSubjectId = " & cboSubject.SelectedValue
        End If

        ' Same rule as the subject: a -9999 assessment leaves out the assessment clause, so every
        ' assessment type is reported.
        If CboAssessType.SelectedValue <> -9999 Then
            SqlQryCond = SqlQryCond & " And AllStudents.AssessmentId = " & CboAssessType.SelectedValue
            SqlQryCond_USACoursePart = SqlQryCond_USACoursePart & " And USACourseSubjectAssessment.AssessmentId = " & CboAssessType.SelectedValue
        End If

        Dim SqlAllStudents As String = ""

        ' One row per student per configured trial. Students join only on course, so every student
        ' of the course meets every subject, assessment and trial of the course part; the division
        ' filter here limits only the Divisions rows, and the student's own division is narrowed
        ' later by the outer AllStudents.DivisionID filter. The GROUP BY lists every selected
        ' column, so it removes duplicate rows the same way DISTINCT would. The tables named in
        ' SqlQryCond_USACoursePart must stay in this FROM clause.
        SqlAllStudents = "SELECT USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo, Students.AdmissionNoActual, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId,USACourseSubject.SlOrder, USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder
            FROM (USATrialMaster INNER JOIN (USASubjectMaster INNER JOIN (((((Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)
            Where " & SqlQryCond_USACoursePart & "
            GROUP BY USACourseSubject.CourseSubjectId, USASubjectMaster.ShortName, USACourseSubjectTrial.CourseSubjectAssessmentId, USAAssessmentMaster.AssessmentName, USACourseSubjectAssessment.AssessmentId, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.MaxMark, Students.AdmissionNo, Students.Name, Students.ClassNo , Students.AdmissionNoActual, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAAssessmentMaster.AssessmentShort, Courses.CourseID, Students.DivisionID, USACoursePart.PartId,USACourseSubject.SlOrder,USACourseSubjectAssessment.AssessmentOrder, USACourseSubjectTrial.TrialOrder "


        Dim SqlTMEntrynNew As String = ""
        Dim SqlCourseFinalNew As String = ""
        Dim SqlFinalDoneNew As String = ""
        Dim SqlFinalSetCaption As String = ""

        Dim SqlCondition As String = ""
        Dim SqlTermTotalQry As String = ""


        ' The absent symbol is read at run time and put into the SQL as a literal; doubling single
        ' quotes with Replace keeps the literal intact if the symbol is an apostrophe.
        Dim AbsentChar = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)


        ' Mark text per entry: null attendance and empty attendance both give '', attendance 'A'
        ' gives the absent symbol, and anything else gives the stored mark run through CDbl then
        ' CStr, so trailing zeros drop (45.50 shows as 45.5).
        SqlTMEntrynNew = "SELECT USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.TermId, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.TrialEntryId, USATrialMarkEntry.CourseSubjectTrialId,                             
            IIF(USATrialMarkEntryDet.Attendance is null,'', IIF(USATrialMarkEntryDet.Attendance ='A','" & Replace(AbsentChar, "'", "''") & "',  IIF(USATrialMarkEntryDet.Attendance ='','',  CStr(Cdbl(USATrialMarkEntryDet.Mark))))) AS Mark
            FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId"

        ' Converted mark per term, student, assessment and subject, with a stored 0 shown as an
        ' empty string. The RIGHT JOIN to USAGradeMaster keeps terms that have no grade.
        SqlCourseFinalNew = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalAssessment.AssessmentId, USACourseFinalOverAll.AdmissionNo, 
        	iif(USACourseFinalAssessment.Mark=0,'',USACourseFinalAssessment.Mark) as Mark
            FROM (USACourseFinalOverAll INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm ON USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId"


        ' Counts final records per subject, term, course and division; the outer query turns a
        ' missing count into 0 for ConvertStat. Divisions joins on course only, so every division
        ' of a course gets the same course-wide count.
        SqlFinalDoneNew = "SELECT USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID, Count(USACourseFinalOverAll.AdmissionNo) AS CountFinal
            FROM ((USACoursePart LEFT JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId
            GROUP BY USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.TermId, USACoursePart.CourseId, Divisions.DivisionID"


        ' The nested IIf takes the first match in order: AvgBestSum 'A', 'B' or 'S', then a
        ' nonzero AvgBestCount, then a nonzero SumBestCount, then 'Convert To' when a
        ' final-setting row exists, else NULL. For example, AvgBestSum not A, B or S with
        ' AvgBestCount 2 gives "Avg of Best 2". This query reuses SqlQryCond_USACoursePart, so its
        ' FROM must keep every table that filter names.
        SqlFinalSetCaption = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectTrial.TermId, 
        		IIf([AvgBestSum]='A','Average',
        		IIf([AvgBestSum]='B','Best',
        		IIf([AvgBestSum]='S','Sum',
        		IIf([AvgBestCount]<>0,'Avg of Best ' & [AvgBestCount],
        		IIf([SumBestCount]<>0,'Sum of Best ' & [SumBestCount],
        		IIf(USACourseFinalSetting.CourseSubjectAssessmentId IS NOT NULL ,'Convert To',NULL)))))) AS Convertto_caption,
        		USACourseSubjectAssessment.Weightage
            FROM (((USACoursePart INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment LEFT JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) 
            ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
            Where " & SqlQryCond_USACoursePart

        ' rdlcCondition is "eee" when any term mark is null and empty otherwise, taken over all
        ' terms and students of a subject. A subject with both null and filled term marks gets
        ' "eee", so each subject gives one row here and its report rows come out once.
        SqlCondition = "SELECT USACourseFinalOverAll.CourseSubjectId, Max(IIF( USACourseFinalTerm.TermMark Is null,'eee' , '')) AS rdlcCondition  FROM(USACourseFinalOverAll INNER JOIN USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN  USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId GROUP BY USACourseFinalOverAll.CourseSubjectId "

        ' Term total, percentage and grade per term, subject and student; the RIGHT JOIN keeps
        ' terms with no grade, leaving GradeName null.
        SqlTermTotalQry = "SELECT USACourseFinalTerm.TermId, USACourseFinalOverAll.CourseSubjectId, USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMarkInPer, USAGradeMaster.GradeName
                                From USACourseFinalOverAll INNER Join (USAGradeMaster RIGHT Join USACourseFinalTerm On USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId "


        ' AllStudents is LEFT JOINed to every subquery, so a student's trial row is kept even with
        ' no mark, conversion, caption or total; those columns are then null. Numbers are turned
        ' into text with CStr while nulls stay null, and the outer GROUP BY again drops
        ' duplicates. CondQry joins on subject only, so its flag applies across all terms. Rows
        ' come out by class number and name, then subject, assessment and trial order.
        Dim SqlQry As String = "SELECT AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, AllStudents.SubjectName, AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId
        		,IIF(ISNULL(AllStudents.MaxMark),NULL, CSTR(AllStudents.MaxMark)) as MaxMark
        		,IIF(ISNULL(TMEntry.Mark),NULL, CSTR(TMEntry.Mark))  As Mark 
        		,IIF(ISNULL(CourseFinal.Mark),NULL, CSTR(CourseFinal.Mark))  As Convertto
        		,IIF(ISNULL(TermTotalQry.TermMark),NULL, CSTR(TermTotalQry.TermMark)) AS Total
        		,IIF(ISNULL(TermTotalQry.TermMarkInPer),NULL, CSTR(TermTotalQry.TermMarkInPer)) AS TotalPer
        		,TermTotalQry.GradeName
        		,IIf(FinalDone.CountFinal Is Null,0,FinalDone.CountFinal) AS ConvertStat
        		,FinalSetCaption.Convertto_caption
        		,IIf(IsNull(FinalSetCaption.weightage),Null,CStr(FinalSetCaption.weightage)) AS weightage
        		,FinalDone.CountFinal, CondQry.rdlcCondition
            FROM ((((( " & "(" & SqlAllStudents & ") As AllStudents LEFT JOIN (" & SqlTMEntrynNew & ") As  TMEntry ON (AllStudents.CourseSubjectId = TMEntry.CourseSubjectId) AND (AllStudents.CourseSubjectTrialId = TMEntry.CourseSubjectTrialId) AND (AllStudents.TermId = TMEntry.TermId) AND (AllStudents.AdmissionNo = TMEntry.AdmissionNo)) LEFT JOIN (" & SqlCourseFinalNew & ") As  CourseFinal ON (AllStudents.TermId = CourseFinal.TermId) AND (AllStudents.AdmissionNo = CourseFinal.AdmissionNo) AND (AllStudents.AssessmentId = CourseFinal.AssessmentId) AND (AllStudents.CourseSubjectId = CourseFinal.CourseSubjectId)) LEFT JOIN (" & SqlFinalDoneNew & ") As  FinalDone ON (AllStudents.CourseSubjectId = FinalDone.CourseSubjectId) AND (AllStudents.TermId = FinalDone.TermId) AND (AllStudents.CourseID = FinalDone.CourseId) AND (AllStudents.DivisionID = FinalDone.DivisionID)) LEFT JOIN (" & SqlFinalSetCaption & ") As  FinalSetCaption ON (AllStudents.TermId = FinalSetCaption.TermId) AND (AllStudents.CourseSubjectAssessmentId = FinalSetCaption.CourseSubjectAssessmentId))
             LEFT JOIN (" & SqlCondition & ") AS CondQry ON AllStudents.CourseSubjectId = CondQry.CourseSubjectId )
            LEFT JOIN (" & SqlTermTotalQry & ") AS TermTotalQry  ON (AllStudents.AdmissionNo = TermTotalQry.AdmissionNo) AND (AllStudents.CourseSubjectId = TermTotalQry.CourseSubjectId) AND (AllStudents.TermId = TermTotalQry.TermId)
            Where " & SqlQryCond & "
            GROUP BY AllStudents.AdmissionNo, AllStudents.Name, AllStudents.ClassNo, AllStudents.AdmissionNoActual, AllStudents.CourseID, AllStudents.DivisionID, AllStudents.SubjectId, AllStudents.CourseSubjectId, AllStudents.ShortName, AllStudents.SubjectName, AllStudents.AssessmentShort, AllStudents.CourseSubjectAssessmentId, AllStudents.AssessmentName, AllStudents.AssessmentId, AllStudents.TrialId, AllStudents.TrialName, AllStudents.CourseSubjectTrialId, AllStudents.TermId, AllStudents.MaxMark, TMEntry.Mark, CourseFinal.Mark, TermTotalQry.TermMark, TermTotalQry.TermMarkInPer, TermTotalQry.GradeName, FinalSetCaption.Convertto_caption, FinalDone.CountFinal,FinalSetCaption.weightage,AllStudents.SlOrder,AllStudents.AssessmentOrder, AllStudents.TrialOrder,CondQry.rdlcCondition
        ORDER BY AllStudents.ClassNo, AllStudents.Name, AllStudents.SlOrder, AllStudents.AssessmentOrder, AllStudents.TrialOrder "

        ' getDataTable's result, Nothing included, is stored as is; viewReport handles the Nothing
        ' and empty cases.
        dtRpt = getDataTable(SqlQry, conSchool, Nothing)

    End Sub

    ''' <summary>
    ''' A missing course or -99999 fills the list from a false condition, so no divisions appear;
    ''' any other course lists only that course's divisions, sorted by SlOrder instead of the first
    ''' column.
    ''' </summary>
    Private Sub fillDivision()
        Dim StrCondition As String = "1=1"
        Dim StrSort As String = "1"


        CboDivison.DataSource = Nothing
        CboDivison.Items.Clear()

        If cboCourse.SelectedValue = Nothing Then
            StrCondition = " 1 = 2 "
            ucboFillBySort("A.DivisionID", "A.Description", "divisions A inner Join courses B on A.Courseid = B.CourseId where " & StrCondition, CboDivison, conSchool, False, False, True, False, False, "2", "Asc", StrSort, Nothing)
        ElseIf cboCourse.SelectedValue = -99999 Then
            StrCondition = " 1 = 2 "
            ucboFillBySort("A.DivisionID", "A.Description", "divisions A inner Join courses B on A.Courseid = B.CourseId where " & StrCondition, CboDivison, conSchool, False, False, True, False, False, "2", "Asc", StrSort, Nothing)
        Else
            StrCondition = StrCondition & " And B.CourseID=" & cboCourse.SelectedValue
            StrSort = " A.SlOrder"

            ucboFillBySort("A.DivisionID", "A.Description", "divisions A inner Join courses B on A.Courseid = B.CourseId where " & StrCondition, CboDivison, conSchool, False, False, True, False, False, "2", "Asc", StrSort, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Unless the course is -99999, terms come from the trials of the course's subjects, with the
    ''' course filter left out for -9999; with -99999, every term that has any trial is listed.
    ''' DISTINCT stops a term from repeating once per trial, and the list is ordered by TermOrder.
    ''' </summary>
    Private Sub fillTerm()

        Dim StrCondition As String = "1=1"

        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()

        If cboCourse.SelectedValue <> -99999 Then
            If cboCourse.SelectedValue <> -9999 Then
                StrCondition = StrCondition & " And USACoursePart.CourseId=" & cboCourse.SelectedValue
            End If

            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId) On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId 
                Where " & StrCondition, cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        Else
            ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN USACourseSubjectTrial On USATermMaster.TermId = USACourseSubjectTrial.TermId 
                ", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "USATermMaster.TermOrder", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Subjects are limited to part 1. A missing or -99999 course gives an empty list with StrGrpEN
    ''' set; a -9999 course lists subjects only once a real division is chosen, filtering by that
    ''' division; any other course filters by the course. StrMulEN and StrGrpEN are passed on to
    ''' ucboFillBySort as its two option flags.
    ''' </summary>
    Private Sub fillSubject()
        Dim StrCondition As String = "1=1"
        Dim StrSort As String = "1"

        Dim StrMulEN As Boolean
        Dim StrGrpEN As Boolean

        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()

        If cboCourse.SelectedValue = Nothing Then
            StrCondition = " 1 = 2 "
            StrGrpEN = True
        ElseIf cboCourse.SelectedValue = -99999 Then
            StrCondition = " 1 = 2 "
            StrGrpEN = True
        ElseIf cboCourse.SelectedValue = -9999 Then
            StrCondition = " 1 = 2 "
            StrMulEN = True
            If Not CboDivison.SelectedValue Is Nothing Then
                If CboDivison.SelectedValue <> -99999 And CboDivison.SelectedValue <> -9999 Then
                    StrCondition = " 1 = 1 "
                    StrCondition = StrCondition & " And PartId = 1 And Divisions.DivisionId=" & CboDivison.SelectedValue
                    StrSort = " USACourseSubject.SlOrder"
                End If
            End If

        Else
            StrCondition = StrCondition & " And PartId = 1 And USACoursePart.CourseId=" & cboCourse.SelectedValue
            StrSort = " USACourseSubject.SlOrder"
            StrMulEN = True

        End If

        ucboFillBySort("DISTINCT USACourseSubject.CourseSubjectId", "USASubjectMaster.SubjectName", " (USASubjectMaster INNER JOIN (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN Divisions ON USACoursePart.CourseId = Divisions.CourseID
                    WHERE " & StrCondition, cboSubject, conSchool, StrMulEN, False, StrGrpEN, False, False, "2", "Asc", StrSort, Nothing)
    End Sub
    ''' <summary>
    ''' Reads the course, term, division and subject combos, so it must run after those are filled,
    ''' which is why initCombo and the course handler call it last. Each combo adds its filter only
    ''' when it holds neither sentinel. The GROUP BY gives one row per assessment even when it
    ''' appears in many trials.
    ''' </summary>
    Private Sub FillAssessmentType()
        CboAssessType.DataSource = Nothing
        CboAssessType.Items.Clear()

        Dim StrCondition As String = "1=1"
        Dim StrSource As String = ""

        Dim GrpAdd As Boolean = False
        Dim MulAdd As Boolean = False


        If cboCourse.SelectedValue = Nothing Then
            StrCondition = " 1 = 2 "
            GrpAdd = True
        ElseIf cboCourse.SelectedValue = -99999 Then
            StrCondition = " 1 = 2 "
            GrpAdd = True
        Else

            If cboTerm.SelectedValue <> -9999 And cboTerm.SelectedValue <> -99999 Then
                StrCondition = StrCondition & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue
            End If
            If cboCourse.SelectedValue <> -9999 And cboCourse.SelectedValue <> -99999 Then
                StrCondition = StrCondition & " And Divisions.CourseId = " & cboCourse.SelectedValue
            End If
            If CboDivison.SelectedValue <> -9999 And CboDivison.SelectedValue <> -99999 Then
                StrCondition = StrCondition & " And Divisions.DivisionId = " & CboDivison.SelectedValue
            End If
            If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -99999 Then
                StrCondition = StrCondition & " And USACourseSubject.CourseSubjectID = " & cboSubject.SelectedValue
            End If

            MulAdd = True
        End If

        StrSource = "((USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN Divisions On USACoursePart.CourseId = Divisions.CourseID) INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                WHERE " & StrCondition & "
                GROUP BY USAAssessmentMaster.AssessmentShort, USAAssessmentMaster.AssessmentId"

        ucboFillBySort("USAAssessmentMaster.AssessmentId", "USAAssessmentMaster.AssessmentShort", StrSource, CboAssessType, conSchool, MulAdd, False, GrpAdd, False, False, "2", "Asc", "USAAssessmentMaster.AssessmentId", Nothing)

    End Sub
    ''' <summary>
    ''' Checks combos in screen order and stops at the first one holding -99999, moving focus there
    ''' and naming it in the message; -9999 passes, since FillDTData treats it as no filter for
    ''' subject and assessment.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select() : uMsgE("Select Course") : Return False
        ElseIf CboDivison.SelectedValue = -99999 Then
            CboDivison.Select() : uMsgE("Select Divison") : Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select() : uMsgE("Select Term") : Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            cboSubject.Select() : uMsgE("Select Subject") : Return False
        ElseIf CboAssessType.SelectedValue = -99999 Then
            uMsgE("Select Assessment Type") : CboAssessType.Focus() : Return False

        End If

        Return True
    End Function

    ''' <summary>
    ''' Setting DataSource in code also raises this event; the ActiveControl test lets only a user's
    ''' change on this combo cascade. Refills run division, subject, term, then assessment, since
    ''' FillAssessmentType reads the others.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged

        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" And cboCourse.SelectedValue <> Nothing Then
                    fillDivision()
                    fillSubject()
                    fillTerm()
                    FillAssessmentType()

                    rvTermReportCustom.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

    ''' <summary>
    ''' A subject change only narrows the assessment list; a -99999 subject skips the refill.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSubject" And cboSubject.SelectedValue <> -99999 Then
                    FillAssessmentType()
                    rvTermReportCustom.Visible = False
                End If

            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is reset on both the success and the error path, so a failed refresh does not
    ''' leave the wait cursor on.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            cboCourse.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Any exception thrown while building or showing the report is caught here and reported
    ''' through errorTrap after the cursor is reset.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            Cursor = Cursors.WaitCursor
            viewReport()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is reset after Close returns, and on error before errorTrap reports it.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Me.Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus through the form in a fixed chain: course, division, term, subject,
    ''' assessment type, admission-number box, then the View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboDivison.Focus()


        End If
    End Sub

    Private Sub CboDivison_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()

        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboAssessType.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()

        End If
    End Sub

    ''' <summary>
    ''' An assessment change refills nothing, because no other list depends on it; it only hides the
    ''' shown report.
    ''' </summary>
    Private Sub CboAssessType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboAssessType.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "CboAssessType" And CboAssessType.SelectedValue <> Nothing Then
                    rvTermReportCustom.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' LoadFlag brackets init; focus goes to cboCourse only after every combo has been filled.
    ''' </summary>
    Private Sub FrmTermReportCustom_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            LoadFlag = True
            init()
            LoadFlag = False
            cboCourse.Focus()
            cboCourse.Select()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub CboAssessType_KeyDown(sender As Object, e As KeyEventArgs) Handles CboAssessType.KeyDown
        If e.KeyValue = Keys.Enter Then
            chkShowAdmissionNo.Focus()
        End If
    End Sub

    Private Sub chkShowAdmissionNo_KeyDown(sender As Object, e As KeyEventArgs) Handles chkShowAdmissionNo.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Division is one of the assessment filters, so the assessment list is rebuilt; the subject
    ''' and term lists are left as they are.
    ''' </summary>
    Private Sub CboDivison_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivison.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "CboDivison" And CboDivison.SelectedValue <> Nothing Then
                    FillAssessmentType()
                    rvTermReportCustom.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Term is one of the assessment filters, so a user's term change rebuilds only the assessment
    ''' list and hides the report.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboTerm" And cboTerm.SelectedValue <> Nothing Then
                    FillAssessmentType()
                    rvTermReportCustom.Visible = False
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Admission-number display is a report parameter, so any toggle hides the report until View is
    ''' pressed again.
    ''' </summary>
    Private Sub chkShowAdmissionNo_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAdmissionNo.CheckedChanged
        rvTermReportCustom.Visible = False
    End Sub

End Class
