' Builds a division-wise performance report for one course and term, giving each division's marks
' as a percentage for each subject. The selection combos cascade from the course. Picking a course
' refills the divisions, terms, subjects and assessment list, while changing the term, subject or
' analysis mode refills only the assessment list. On View, isValidView checks the required
' choices, and viewGraph composes one nested SQL query for the chosen mode: assessment trials,
' periodic assessment groups, or term finals. It loads the result into a DataTable and hands it,
' with caption parameters, to the report viewer. Selection changes hide the viewer so a report
' that no longer matches the choices is not left on screen.
Imports System.ComponentModel
Imports Microsoft.Reporting.WinForms
Public Class frmDivisionWisePerformanceGraph
    ''' <summary>
    ''' Set in Load to a folder under the application's startup path.
    ''' </summary>
    Private reportPath As String


    ''' <summary>
    ''' Runs from Load. It sets the title icon first, then fills and resets the controls through
    ''' refreshForm.
    ''' </summary>
    Private Sub init()

        initForm()

        refreshForm()

    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Shared by Load and the Refresh button, so a refresh returns the form to the same starting
    ''' state. The combos are refilled from the course downward, the Assessment and Subject options
    ''' are passed True, the other three options False, and the viewer stays hidden until a View
    ''' succeeds.
    ''' </summary>
    Private Sub refreshForm()
        ' Runs before the option buttons are set, so FillOptionCombo here reads whatever mode the
        ' buttons held at that moment.
        initCombo()

        rbnChecked(True, rbnAssess, rbnSubject)
        rbnChecked(False, rbnPeriAssess, rbnTerm, rbnDivision)

        rvDivWisePerGrph.Visible = False
        cboCourse.Focus()
    End Sub

    ''' <summary>
    ''' Order matters. The course combo is filled first because the division, subject and term fills
    ''' all read cboCourse.SelectedValue. FillOptionCombo runs last because it reads the course,
    ''' term and subject values.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillSubject()
        fillTerm()
        FillOptionCombo()
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ' Courses are listed in CourseOrder order, ascending.
        ucboFillBySort("CourseID", "Description", "Courses",
                       cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        CboDivision.DataSource = Nothing
        CboDivision.Items.Clear()
        ' When the course value is -99999, the division list is queried with WHERE 1=2, which
        ' matches no rows, so no division of any course appears. Otherwise only divisions whose
        ' CourseID equals the selected course are loaded, ordered by SlOrder.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2",
                           CboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)

        Else
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue,
                           CboDivision, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If

    End Sub

    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        ' Same pattern as fillDivision: a course value of -99999 gives a WHERE 1=2 query that
        ' returns no subjects.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2",
                           cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' The value column is CourseSubjectId, not SubjectId, so cboSubject.SelectedValue is a
            ' course-subject id. viewGraph and FillOptionCombo compare it against CourseSubjectId
            ' columns. Only subjects of the course part resolved by getCoursePartId for
            ' gcnstPart1Id are listed.
            ucboFillBySort("CourseSubjectId", "SubjectName",
                           " USACourseSubject INNER JOIN USASubjectMaster " &
                           "ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId " &
                           "WHERE CoursePartId=" & getCoursePartId(conSchool, cboCourse.SelectedValue, gcnstPart1Id),
                           cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub


    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2",
                           cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Terms come from the trials set up for the selected course's gcnstPart1Id part.
            ' DISTINCT keeps each term once, even though the joins return it for every subject and
            ' assessment that uses it. The vbCrLf and spaces inside the string are only whitespace
            ' to SQL.
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName",
                           " USATermMaster INNER JOIN ((USACoursePart INNER JOIN (USACourseSubject INNER JOIN " &
                            "USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                            "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectTrial ON " &
                            "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " &
                            "ON USATermMaster.TermId = USACourseSubjectTrial.TermId" & vbCrLf &
                            "                            WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ")) ",
                           cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' One combo serves two kinds of list, and the label text tells the user which one it holds. In
    ''' the third mode the combo, label and required-field star are hidden, and isValidView does not
    ''' check the combo then.
    ''' </summary>
    Private Sub EnableOptionCombo()

        If rbnAssess.Checked Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblAssess.Text = "Assessment"
            lblAssessStar.Visible = True
        ElseIf rbnPeriAssess.Checked Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblAssess.Text = "Periodic Assessment Group"
            lblAssessStar.Visible = True
        Else
            lblAssess.Visible = False
            CboAssessType.Visible = False
            lblAssessStar.Visible = False

        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the assessment list for the current mode. It is called whenever the course, term,
    ''' subject or mode changes, so its contents always follow those choices.
    ''' </summary>
    Private Sub FillOptionCombo()
        CboAssessType.DataSource = Nothing
        CboAssessType.Items.Clear()

        Dim strWhere As String
        Dim strFrom As String

        ' Seeding the filter with "1=1" lets every optional condition be appended with a leading "
        ' And", without tracking which condition is first.
        strWhere = "1=1"
        strFrom = ""

        ' With a course value of -99999 the list is loaded from a query that matches nothing, and
        ' the method leaves before any mode-specific query is built.
        If cboCourse.SelectedValue = -99999 Then
            strFrom = "USATrialMaster WHERE 1=2"
            ucboFillBySort("USATrialMaster.TrialId", _
                           "USATrialMaster.TrialName", _
                             strFrom, _
                             CboAssessType, conSchool, _
                             False, False, True, _
                             False, False, "2", "Asc", "", Nothing)

            Exit Sub
        End If

        If rbnAssess.Checked Then
            ' Example: term 3 and course 5 give "1=1 And USACourseSubjectTrial.TermId = 3 And
            ' USACoursePart.CourseId = 5 And USACoursePart.PartId = " followed by gcnstPart1Id.
            If cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue <> Nothing Then
                strWhere = strWhere & " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue
            End If
            If cboCourse.SelectedValue <> -99999 And cboCourse.SelectedValue <> Nothing Then
                strWhere = strWhere & " And USACoursePart.CourseId = " & cboCourse.SelectedValue
                strWhere = strWhere & " And USACoursePart.PartId = " & gcnstPart1Id
            End If
            ' The subject filter is skipped for both -9999 and -99999, as well as for an empty
            ' value.
            If cboSubject.SelectedValue <> -9999 And cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> Nothing Then
                strWhere = strWhere & " And USACourseSubjectAssessment.CourseSubjectID = " & cboSubject.SelectedValue
            End If

            ' Lists trials linked through course part, course subject and subject assessment to
            ' the filtered trial rows. DISTINCT keeps each trial once, even when several subjects
            ' use it.
            ucboFillBySort("DISTINCT USATrialMaster.TrialId", _
                         "USATrialMaster.TrialName", _
                         "USATrialMaster INNER JOIN (USATermMaster " & vbCrLf &
                    "                    INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & vbCrLf &
                    "                    INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & vbCrLf &
                    "                    INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & vbCrLf &
                    "                    ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " & vbCrLf &
                    "                    WHERE " & strWhere, CboAssessType, conSchool,
            False, False, True, False, False, "2", "Asc", "", Nothing)

        ElseIf rbnPeriAssess.Checked Then
            ' Periodic groups are filtered through the course-to-periodic-assessment link (alias
            ' B) on course and term only; the subject choice is not applied in this mode.
            If cboCourse.SelectedValue <> -99999 Then
                strWhere = strWhere & " And B.CourseID = " & cboCourse.SelectedValue
            End If
            If cboTerm.SelectedValue <> -99999 Then
                strWhere = strWhere & " And B.TermId = " & cboTerm.SelectedValue
            End If

            ' strFrom carries the joins, the WHERE clause and a GROUP BY on the group id and name,
            ' so each periodic assessment group appears once however many course links it has.
            strFrom = "(USAPeriodicAssessment AS A INNER JOIN USACoursePeriodicAssessment AS B ON A.PeriodicAssessmentId = B.PeriodicAssessmentId) " &
                "INNER JOIN Courses ON B.CourseId = Courses.CourseID" & vbCrLf & _
                "                where " & strWhere & " GROUP BY A.PeriodicAssessmentId, A.PeriodicAssessment, A.PeriodicAssessment"


            ucboFillBySort("A.PeriodicAssessmentId", _
                           "A.PeriodicAssessment", _
                           strFrom, _
                           CboAssessType, conSchool, _
                           False, False, True, _
                           False, False, "2", "Asc", "A.PeriodicAssessmentId", Nothing)
        Else

            ' In the third mode the combo is hidden, and WHERE 1 =2 loads it from a query that
            ' matches no rows.
            ucboFillBySort("USAPeriodicAssessment.PeriodicAssessmentId", _
                               "USAPeriodicAssessment.PeriodicAssessment", _
                               " USAPeriodicAssessment where 1 =2 ", _
                                 CboAssessType, conSchool, _
                                 False, False, True, _
                                 False, False, "2", "Asc", "USAPeriodicAssessment.PeriodicAssessment", Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Checks the required choices in order (course, term, then the assessment combo) and stops at
    ''' the first failure with a message. Division and subject are optional; in viewGraph, a value
    ''' of -9999 for them drops the filter.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgE("Select Course")
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgE("Select Term")
            Return False
        ElseIf CboAssessType.SelectedValue = -99999 And rbnAssess.Checked = True Then
            uMsgE("Select Assessment")
            CboAssessType.Focus()
            Return False
        ElseIf CboAssessType.SelectedValue = -99999 And rbnPeriAssess.Checked = True Then
            uMsgE("Select Periodic Assessment Group")
            CboAssessType.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Every mode builds the same shape of result: one row per course, division and course subject,
    ''' with a percentage MarkPer plus the names and sort orders the report uses. Marks are summed
    ''' per division, then divided by the maximum mark times the number of students in that
    ''' division.
    ''' </summary>
    Private Sub viewGraph()

        Dim strSQL As String
        Dim strPEMark As String
        Dim strPEMaxMark As String
        Dim strPEAll As String
        Dim strStudentCount As String
        Dim dt As New DataTable

        ' Counts the students in each division across the whole Students table, with no course or
        ' term filter. This count is the denominator's multiplier in every mode.
        strStudentCount = "SELECT Students.DivisionID, Count(Students.AdmissionNo) AS CntAdm FROM Students " _
             & "GROUP BY Students.DivisionID"

        If rbnAssess.Checked Then

            ' Assessment mode: sums the detail marks per course subject, trial, course and
            ' division for the chosen term and trial. It carries the trial's MaxMark, the subject
            ' names and both sort orders.
            strPEAll = "SELECT USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.CourseSubjectTrialId, Students.CourseID, Students.DivisionID, " _
                    & vbCrLf & "                              Divisions.Description,Divisions.SlOrder AS DivOrder,Sum(USATrialMarkEntryDet.Mark) AS totMark, USASubjectMaster.SubjectName, USASubjectMaster.ShortName,USACourseSubject.SlOrder, USACourseSubjectTrial.MaxMark" _
                    & vbCrLf & "                              FROM (USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON " _
                    & vbCrLf & "                              USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN (Divisions INNER JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON " _
                    & vbCrLf & "                              (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" _
                    & vbCrLf & "                              WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND " _
                    & "((USACourseSubjectTrial.TrialId)=" & CboAssessType.SelectedValue & "))" _
                    & vbCrLf & "                              GROUP BY USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.CourseSubjectTrialId, Students.CourseID, Students.DivisionID, " _
                    & "Divisions.Description,Divisions.SlOrder,USASubjectMaster.SubjectName, " _
                    & "USASubjectMaster.ShortName,USACourseSubject.SlOrder," _
                    & "USACourseSubjectTrial.MaxMark "

            ' Example: a division of 40 students with totMark 1800 on a trial whose MaxMark is 50
            ' gives Round(1800 / (50 × 40) × 100, 2) = 90.00.
            strSQL = "SELECT AllSubject.CourseID, AllSubject.DivisionID," _
                    & "AllSubject.Description, AllSubject.SubjectName, " _
                    & "AllSubject.ShortName, Round((AllSubject.totMark/(AllSubject.MaxMark*StudCount.CntAdm)*100),2) AS MarkPer, AllSubject.CourseSubjectId, AllSubject.SlOrder,AllSubject.DivOrder" & _
                vbCrLf & "                            FROM (" & strPEAll & ") AS AllSubject INNER JOIN (" & strStudentCount & ") AS StudCount ON AllSubject.DivisionID = StudCount.DivisionID" & _
                " WHERE (((AllSubject.CourseID)=" & cboCourse.SelectedValue & ")"

            ' Optional filters: a division or subject value of -9999 leaves that filter out, so
            ' all divisions or all subjects of the course are reported.
            If CboDivision.SelectedValue <> -9999 Then
                strSQL = strSQL & " AND ((AllSubject.DivisionID)=" & CboDivision.SelectedValue & ")"
            End If

            If cboSubject.SelectedValue <> -9999 Then
                strSQL = strSQL & " AND ((AllSubject.CourseSubjectId)=" & cboSubject.SelectedValue & ")"
            End If
            ' Closes the group opened after WHERE, so the optional AND conditions fall inside it;
            ' the query is unbalanced without it.
            strSQL = strSQL + ")"
        ElseIf rbnPeriAssess.Checked Then
            ' Periodic mode: sums the final marks per course, subject and division for the chosen
            ' term and periodic group. Only assessments whose ConsiderPromotion equals the chosen
            ' group's PromotionBased value are counted.
            strPEMark = "SELECT Students.CourseID, USAPeriodicAssessmentFinal.CourseSubjectId, " _
                   & "Students.DivisionID, Sum(USAPeriodicAssessmentFinalMarkDet.Mark) AS totMark" _
                   & vbCrLf & "                       FROM (USAPeriodicAssessmentFinal INNER JOIN " _
                   & "(USAPeriodicAssessmentFinalMarkDet INNER JOIN USACourseSubjectAssessment ON " _
                   & "USAPeriodicAssessmentFinalMarkDet.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON" _
                   & " USAPeriodicAssessmentFinal.CourseSubjectId = " _
                   & "USACourseSubjectAssessment.CourseSubjectId) " _
                   & vbCrLf & "                       INNER JOIN " _
                   & "(USAPeriodicAssessmentFinalMark INNER JOIN Students ON USAPeriodicAssessmentFinalMark.AdmissionNo = " _
                   & "Students.AdmissionNo) ON (USAPeriodicAssessmentFinalMark.PAFinalMarkId = " _
                   & "USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) AND (USAPeriodicAssessmentFinal.PAFinalId = " _
                   & "USAPeriodicAssessmentFinalMark.PAFinalId)" _
                   & vbCrLf & "                       WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND " _
                    & "((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ") AND " _
                    & "((USACourseSubjectAssessment.ConsiderPromotion)=(SELECT USAPeriodicAssessment.PromotionBased " _
                     & "FROM USAPeriodicAssessment " _
                     & "WHERE (((USAPeriodicAssessment.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ")))))" _
                   & vbCrLf & "                       GROUP BY Students.CourseID, USAPeriodicAssessmentFinal.CourseSubjectId, Students.DivisionID"

            ' Sums the maximum marks under the same term, group and promotion filters, but per
            ' course subject and mark sheet (PAFinalMarkId), and without any student join.
            strPEMaxMark = "SELECT USAPeriodicAssessmentFinal.CourseSubjectId, Sum(USAPeriodicAssessmentFinalMarkDet.MaxMark) AS MaxScore, " _
                  & "USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId" _
                   & vbCrLf & "                          FROM (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMarkDet INNER JOIN USACourseSubjectAssessment " _
                   & "ON USAPeriodicAssessmentFinalMarkDet.AssessmentId = USACourseSubjectAssessment.AssessmentId) " _
                   & "ON USAPeriodicAssessmentFinal.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
                   & vbCrLf & "                          INNER JOIN USAPeriodicAssessmentFinalMark ON (USAPeriodicAssessmentFinalMark.PAFinalMarkId = " _
                   & "USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) AND (USAPeriodicAssessmentFinal.PAFinalId = " _
                   & "USAPeriodicAssessmentFinalMark.PAFinalId)" _
                    & vbCrLf & "                          WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND " _
                     & "((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ") AND " _
                    & "((USACourseSubjectAssessment.ConsiderPromotion)=(SELECT USAPeriodicAssessment.PromotionBased " _
                     & "FROM USAPeriodicAssessment " _
                     & "WHERE (((USAPeriodicAssessment.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ")))))" _
                   & vbCrLf & "                          GROUP BY USAPeriodicAssessmentFinal.CourseSubjectId, USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId"

            ' Pairs each division's total with the maximum score rows for the same course subject;
            ' the join is on CourseSubjectId alone.
            strPEAll = "SELECT PEMark.CourseID, PEMark.CourseSubjectId, PEMark.DivisionID, PEMark.totMark, PEMaxMark.MaxScore" _
                    & vbCrLf & "                              FROM (" & strPEMark & ") AS PEMark INNER JOIN (" & strPEMaxMark & ") AS PEMaxMark ON PEMark.CourseSubjectId = PEMaxMark.CourseSubjectId"


            ' Adds subject and division names and both sort orders, and applies the same
            ' percentage formula using MaxScore. DISTINCT drops rows that come out identical after
            ' the joins.
            strSQL = "SELECT DISTINCT AllSubject.CourseID, AllSubject.CourseSubjectId, AllSubject.DivisionID, AllSubject.totMark, AllSubject.MaxScore, StudCount.CntAdm, " _
                     & "USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Divisions.Description,Round((AllSubject.totMark/(AllSubject.MaxScore*StudCount.CntAdm))*100,2) AS MarkPer,Divisions.SlOrder AS DivOrder, USACourseSubject.SlOrder" _
                     & vbCrLf & "                           FROM USASubjectMaster INNER JOIN ((((" & strPEAll & ") AS AllSubject INNER JOIN " _
                     & "(" & strStudentCount & ") StudCount ON AllSubject.DivisionID = StudCount.DivisionID) " _
                     & "INNER JOIN USACourseSubject ON AllSubject.CourseSubjectId = USACourseSubject.CourseSubjectId) " _
                     & "INNER JOIN Divisions ON AllSubject.DivisionID = Divisions.DivisionID) ON USASubjectMaster.SubjectId = " _
                     & "USACourseSubject.SubjectId" _
                     & vbCrLf & "                           WHERE (((AllSubject.CourseID)=" & cboCourse.SelectedValue & ") "

            If CboDivision.SelectedValue <> -9999 Then
                strSQL = strSQL & " AND ((AllSubject.DivisionID)=" & CboDivision.SelectedValue & ")"
            End If

            If cboSubject.SelectedValue <> -9999 Then
                strSQL = strSQL & " AND ((AllSubject.CourseSubjectId)=" & cboSubject.SelectedValue & ")"
            End If

            ' Closes the WHERE group, as in the assessment branch.
            strSQL = strSQL + ")"

        Else
            ' Third mode: uses the final overall term records for the chosen term only. The
            ' assessment combo plays no part in this query.
            strPEMark = "SELECT Students.CourseID, USACourseFinalOverAll.CourseSubjectId, Students.DivisionID, Sum(USACourseFinalAssessment.Mark) AS totMark" _
           & vbCrLf & "                       FROM ((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) " _
           & vbCrLf & "                       INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId" _
           & vbCrLf & "                       WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & "))" _
           & vbCrLf & "                       GROUP BY Students.CourseID, USACourseFinalOverAll.CourseSubjectId, Students.DivisionID "

            strPEMaxMark = "SELECT USACourseFinalOverAll.CourseSubjectId, Sum(USACourseFinalAssessment.MaxMark) AS MaxScore, USACourseFinalTerm.FinalTermId" _
           & vbCrLf & "                          FROM (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId" _
           & vbCrLf & "                          WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & "))" _
           & vbCrLf & "                          GROUP BY USACourseFinalOverAll.CourseSubjectId, USACourseFinalTerm.FinalTermId "

            ' Here the course, division and subject filters go inside the AllSubject subquery, so
            ' the outer select that follows has no WHERE clause of its own.
            strPEAll = "SELECT  TEMark.CourseID, TEMark.CourseSubjectId, TEMark.DivisionID, TEMark.totMark, TEMaxMark.MaxScore" _
           & vbCrLf & "                              FROM (" & strPEMark & ") AS TEMark INNER JOIN (" & strPEMaxMark & ") TEMaxMark ON TEMark.CourseSubjectId = TEMaxMark.CourseSubjectId" _
           & vbCrLf & "                              WHERE (((TEMark.CourseID)=" & cboCourse.SelectedValue & ") "

            If CboDivision.SelectedValue <> -9999 Then
                strPEAll = strPEAll & " AND ((TEMark.DivisionID)=" & CboDivision.SelectedValue & ")"
            End If

            If cboSubject.SelectedValue <> -9999 Then
                strPEAll = strPEAll & " AND ((TEMark.CourseSubjectId)=" & cboSubject.SelectedValue & ")"
            End If

            ' Closes the group opened after the inner WHERE, which in turn ends the AllSubject
            ' subquery text before it is wrapped in parentheses below.
            strPEAll = strPEAll + ")"

            strSQL = "Select DISTINCT AllSubject.CourseID, AllSubject.CourseSubjectId, AllSubject.DivisionID, AllSubject.totMark, AllSubject.MaxScore, StudCount.CntAdm," _
                   & " Round((AllSubject.totMark/(AllSubject.MaxScore*StudCount.CntAdm))*100,2) As MarkPer, USASubjectMaster.SubjectName," _
                   & " USASubjectMaster.ShortName, Divisions.Description,USACourseSubject.SlOrder, Divisions.SlOrder AS DivOrder" _
                   & vbCrLf & "                            FROM(USASubjectMaster INNER JOIN (((" & strPEAll & ") AS AllSubject INNER JOIN " _
                   & "(" & strStudentCount & ") AS StudCount On AllSubject.DivisionID = StudCount.DivisionID)" _
                   & " INNER JOIN USACourseSubject On AllSubject.CourseSubjectId = USACourseSubject.CourseSubjectId)" _
                   & " On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN Divisions On AllSubject.DivisionID = Divisions.DivisionID"

        End If


        ' Runs the composed query on the school connection. All three modes return the MarkPer,
        ' DivOrder and SlOrder columns under the same names.
        dt = getDataTable(strSQL, conSchool, Nothing)

        ' An empty result hides the viewer and shows a message instead of rendering an empty
        ' report.
        If dt.Rows.Count > 0 Then
            Dim param As New Hashtable


            ' The report header is built from the two school name parts joined by a space, plus
            ' the place, course and term texts shown in the combos.
            param.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            param.Add("StrPlace", gSchoolPlace)
            param.Add("StrCourse", cboCourse.Text)

            ' A division value of -9999 matches the unfiltered query, so the caption reads "All".
            If CboDivision.SelectedValue <> -9999 Then
                param.Add("StrDivision", CboDivision.Text)
            Else
                param.Add("StrDivision", "All")
            End If

            If cboSubject.SelectedValue <> -9999 Then
                param.Add("StrSubject", cboSubject.Text)
            Else
                param.Add("StrSubject", "All")
            End If


            param.Add("StrTerm", cboTerm.Text)
            ' The analysis caption and method follow the mode; in the third mode both are empty
            ' because no assessment was chosen.
            If rbnAssess.Checked Then
                param.Add("StrAnalysisCaption", "Assessment")
                param.Add("AnalysisMethod", CboAssessType.Text)
            ElseIf rbnPeriAssess.Checked Then
                param.Add("StrAnalysisCaption", "Periodic Assessment Group")
                param.Add("AnalysisMethod", CboAssessType.Text)
            Else
                param.Add("StrAnalysisCaption", "")
                param.Add("AnalysisMethod", "")
            End If
            ' StrShowGraph carries only the Subject/Division option as a Boolean; that option does
            ' not change the query.
            If rbnSubject.Checked Then
                param.Add("StrShowGraph", True)
            Else
                param.Add("StrShowGraph", False)
            End If
            ' The viewer is made visible only after the report has been handed over, so an
            ' exception here leaves it hidden.
            ViewRpt(rvDivWisePerGrph, dt, "dsDivWisePerformanceGrph", "rdlcDivWisePerformanceGrph.rdlc", param)
            rvDivWisePerGrph.Visible = True
        Else
            rvDivWisePerGrph.Visible = False
            RALLEREL.mdlMsgBox.uMsgE("No Data For Specified Condition")
        End If
    End Sub

#Region "Form Events"

    ''' <summary>
    ''' Errors during setup are passed to errorTrap rather than stopping the form from opening.
    ''' </summary>
    Private Sub frmDivisionWisePerformanceGraph_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            init()
            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' Filling the combos from code also raises SelectedIndexChanged. The ActiveControl
            ' checks limit the cascade to changes made while the course combo has focus, so
            ' refills started elsewhere do not chain into further refills.
            If IsNothing(ActiveControl) Then Exit Sub
            If ActiveControl.Name <> "cboCourse" Then Exit Sub
            If cboCourse.SelectedValue <> Nothing Then
                ' Dependents are refilled in this order because FillOptionCombo reads the term and
                ' subject values that the earlier fills have just reset.
                fillDivision()
                fillTerm()
                fillSubject()
                FillOptionCombo()
                rvDivWisePerGrph.Visible = False
                cboCourse.Focus()
                ' The division list was just refilled, so the Division option, which may have been
                ' disabled by an earlier division choice, is enabled again.
                rbnDivision.Enabled = True
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try

    End Sub

    ''' <summary>
    ''' Choosing one specific division (a value other than -9999 or -99999) disables the Division
    ''' option and switches to Subject. Any other value enables it again. The viewer is hidden on
    ''' every change, including ones made from code.
    ''' </summary>
    Private Sub CboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivision.SelectedIndexChanged
        If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "CboDivision" AndAlso CboDivision.SelectedValue <> Nothing Then
            If CboDivision.SelectedValue <> -9999 And CboDivision.SelectedValue <> -99999 Then
                rbnDivision.Enabled = False
                rbnSubject.Checked = True
            Else
                rbnDivision.Enabled = True
            End If
        End If
        rvDivWisePerGrph.Visible = False
    End Sub

    ''' <summary>
    ''' A subject change affects only the assessment list in Assessment mode, so only that list is
    ''' refilled.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        If IsNothing(ActiveControl) Then Exit Sub
        If ActiveControl.Name <> "cboSubject" Then Exit Sub
        If cboSubject.SelectedValue <> Nothing Then
            FillOptionCombo()
            rvDivWisePerGrph.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires when a button is unchecked as well as when it is checked, so the else
    ''' branch resets the font of the button being left. The label, visibility and contents of the
    ''' assessment combo follow the new mode.
    ''' </summary>
    Private Sub rbnAssess_CheckedChanged(sender As Object, e As EventArgs) Handles rbnAssess.CheckedChanged
        Try
            If rbnAssess.Checked Then
                rbnAssess.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Bold)
            Else
                rbnAssess.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Regular)
            End If

            EnableOptionCombo()
            FillOptionCombo()
            rvDivWisePerGrph.Visible = False

        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as the Assessment option: bold when checked, regular when cleared, then the
    ''' assessment combo is reshaped and refilled.
    ''' </summary>
    Private Sub rbnPeriAssess_CheckedChanged(sender As Object, e As EventArgs) Handles rbnPeriAssess.CheckedChanged
        Try
            If rbnPeriAssess.Checked Then
                rbnPeriAssess.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Bold)
            Else
                rbnPeriAssess.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Regular)
            End If

            EnableOptionCombo()
            FillOptionCombo()
            rvDivWisePerGrph.Visible = False

        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try
    End Sub

    ''' <summary>
    ''' Selecting this mode hides the assessment combo and refills it empty through the third branch
    ''' of FillOptionCombo.
    ''' </summary>
    Private Sub rbnTerm_CheckedChanged(sender As Object, e As EventArgs) Handles rbnTerm.CheckedChanged
        Try
            If rbnTerm.Checked Then
                rbnTerm.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Bold)
            Else
                rbnTerm.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Regular)
            End If

            EnableOptionCombo()
            FillOptionCombo()
            rvDivWisePerGrph.Visible = False

        Catch ex As Exception
            errorTrap(ex.Message, "Item")

        End Try
    End Sub

    ''' <summary>
    ''' Handles the Subject option. It changes only the font and hides the viewer, because this
    ''' choice feeds nothing but the StrShowGraph parameter at view time.
    ''' </summary>
    Private Sub rbnCourse_CheckedChanged(sender As Object, e As EventArgs) Handles rbnSubject.CheckedChanged
        If rbnSubject.Checked Then
            rbnSubject.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Bold)
        Else
            rbnSubject.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Regular)
        End If
        rvDivWisePerGrph.Visible = False
    End Sub

    Private Sub rbnDivision_CheckedChanged(sender As Object, e As EventArgs) Handles rbnDivision.CheckedChanged
        If rbnDivision.Checked Then
            rbnDivision.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Bold)
        Else
            rbnDivision.Font = New Drawing.Font("Microsoft Sans Serif", 10.0!, Drawing.FontStyle.Regular)
        End If
        rvDivWisePerGrph.Visible = False
    End Sub

    ''' <summary>
    ''' The graph is built only after validation passes; any failure while querying or rendering
    ''' goes to errorTrap.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                viewGraph()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is restored in both the success and the error path, so a failed refresh does not
    ''' leave the wait cursor showing.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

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
    ''' A term change refills the assessment list only when the user changed it directly, but it
    ''' hides the viewer in every case.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        If Not IsNothing(ActiveControl) AndAlso ActiveControl.Name = "cboTerm" AndAlso cboTerm.SelectedValue <> Nothing Then
            FillOptionCombo()
        End If
        rvDivWisePerGrph.Visible = False
    End Sub

    ''' <summary>
    ''' Changing the assessment only hides the viewer; nothing depends on it until View.
    ''' </summary>
    Private Sub CboAssessType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboAssessType.SelectedIndexChanged
        rvDivWisePerGrph.Visible = False
    End Sub


    ''' <summary>
    ''' Enter moves focus along a fixed chain: course, division, term, subject, Assessment option,
    ''' assessment combo, Subject option, then the View button.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboDivision.Focus()
        End If
    End Sub

    Private Sub CboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub

    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnAssess.Focus()
        End If
    End Sub

    Private Sub rbnAssess_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnAssess.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboAssessType.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The periodic and term options lead to the assessment combo like the Assessment option, even
    ''' though the combo is hidden in the term mode.
    ''' </summary>
    Private Sub rbnPeriAssess_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnPeriAssess.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboAssessType.Focus()
        End If
    End Sub

    Private Sub rbnTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboAssessType.Focus()
        End If
    End Sub

    Private Sub CboAssessType_KeyDown(sender As Object, e As KeyEventArgs) Handles CboAssessType.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnSubject.Focus()
        End If
    End Sub

    Private Sub rbnSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The Division option also ends the Enter chain at the View button.
    ''' </summary>
    Private Sub rbnDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub


#End Region

End Class
