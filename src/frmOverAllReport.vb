' Builds a marks report for one course, division and term in one of four modes: internal,
' terminal, both, or overall. Choosing a course refills the division and term lists. The View
' button runs isValidView and then viewReport. viewReport queries the school database and, in some
' modes, writes per-student, per-term totals, percentages and grades into the rows before handing
' the table and header parameters to the report viewer. StrCheck holds the mode letter, and
' StrMarkOnly and StrTotal carry the check boxes into the report. Every change of selection hides
' the viewer so an outdated report is not left on screen.
Option Explicit On

Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb

Public Class frmOverAllReport
    ''' <summary>
    ''' Set to "YES" or "NO" by the Mark Only check box handler and sent to the report as the
    ''' StrMarkOnly parameter.
    ''' </summary>
    Dim StrMarkOnly As String = "NO"
    ''' <summary>
    ''' Set to "YES" or "NO" by the Total check box handler; sent as the StrTotal parameter and
    ''' acted on only in terminal mode.
    ''' </summary>
    Dim StrTotal As String = "NO"
    Dim reportPath As String
    ''' <summary>
    ''' Mode letter "I", "T", "B" or "O", written both by the radio button handlers and by
    ''' viewReport, cleared by refreshForm, and sent to the report as StrCheck.
    ''' </summary>
    Public StrCheck As String = ""
    Public StrMax As String = ""
    Public StrMaxT As String = ""
    Public StrMaxO As String = ""
    Private dtAdmWise As DataTable
    ''' <summary>
    ''' Holds the TermMaxMark sum of the last student-term group processed in both or overall mode,
    ''' so after viewReport it keeps the value of the final group.
    ''' </summary>
    Public Tot_MaxMark As Double = 0
    ''' <summary>
    ''' Header text of the form "Term : name", built in viewReport and passed as the StrTerm
    ''' parameter.
    ''' </summary>
    Public StrTerm As String = ""

#Region "Form Specific Subs"

    ''' <summary>
    ''' Runs once from Load: icon setup first, then the same reset that the Refresh button uses.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
    End Sub

    ''' <summary>
    ''' Restores the default screen: reloaded lists, internal mode selected, viewer hidden, check
    ''' boxes cleared. Unchecking a box that was checked fires its handler, which also puts
    ''' StrMarkOnly or StrTotal back to "NO".
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        rbnChecked(True, rbnInternal)
        rbnChecked(False, rbnTerminal, rbnBoth,rbnOverAll)
        rvOverAll.Visible = False
        cboCourse.Focus()
        chkMarkOnly.Checked = False
        chkTotal.Checked = False
        StrCheck = ""
    End Sub

    ''' <summary>
    ''' Course must be filled first, because the division and term fills read
    ''' cboCourse.SelectedValue to decide what to load.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillTerm()
    End Sub
    Private Sub fillCourse()
        ' The binding is removed before clearing, because WinForms does not allow Items to change
        ' while a DataSource is set.
        cboCourse.DataSource = Nothing : cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivision()
        cboDivision.DataSource = Nothing
        cboDivision.Items.Clear()
        ' -99999 is the value these combos are tested against for "nothing chosen"; isValidView
        ' uses the same test.
        If cboCourse.SelectedValue = -99999 Then
            ' The condition 1=2 matches no row, so the list is rebound with the same columns but
            ' no divisions.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
            Exit Sub
        Else
            ' The selected CourseID is concatenated straight into the WHERE text, so only
            ' divisions of that course appear, ordered by SlOrder.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, cboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Lists only terms that have trial records under assessments of subjects in part gcnstPart1Id
    ''' of the chosen course. DISTINCT collapses the duplicates that the joins produce, one per
    ''' subject and assessment.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        ' With no course chosen, 1=2 leaves the term list empty instead of showing every term.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", " USATermMaster INNER JOIN ((USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId
                            WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ")) ", cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
   
#End Region

#Region "Other Validation Functions"

    ''' <summary>
    ''' Checks course, then division, then term. The first one still at -99999 gets focus and an
    ''' error message, and the function returns False, so viewReport never runs on an incomplete
    ''' selection.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999 Then
            cboCourse.Select() : uMsgE("Select Course")
            Return False
        End If
        If cboDivision.SelectedValue = -99999 Then
            cboDivision.Select() : uMsgE("Select Division")
            Return False
        End If
        If cboTerm.SelectedValue = -99999 Then
            cboTerm.Select() : uMsgE("Select Term")
            Return False
        End If
        Return True
    End Function

#End Region

#Region "Data DIsplay"

    ''' <summary>
    ''' Fetches rows for the chosen mode and, where needed, adds per-student, per-term totals. It
    ''' then passes the table and the header values to ViewRpt, or hides the viewer when nothing
    ''' matched.
    ''' </summary>
    Private Sub viewReport()
        Dim dt As DataTable, SelectedDT As DataRow()
        ' "1=1" keeps the trailing "AND strWhere" in each query valid when no term filter is
        ' built.
        Dim strWhere As String = "1=1"
        Dim StrGrade As String

        Dim IntTotal, DblPer As Double
        Dim dtAdm, dtTerm As New DataTable
        Dim dtAdmWise As New DataTable
        ' Builds the term filter used by every query below, together with the term caption for the
        ' report header.
        If cboTerm.SelectedValue <> -9999 Then
            strWhere = " USACourseFinalTerm.TermId=" & cboTerm.SelectedValue
            StrTerm = "Term          :   " & cboTerm.Text
        Else
            StrTerm = ""
        End If

        ' Internal mode returns one row per student and subject with internal mark, max mark,
        ' rounded percentage and grade. IIf turns a missing mark into an empty string and a
        ' missing max into 0. Rows are limited to the division and to assessments with
        ' ConsiderPromotion='Y', and sorted by term, class number, name and subject order, so the
        ' report receives them grouped that way.
        If rbnInternal.Checked = True Then
            StrCheck = "I"
            dt = getDataTable(" SELECT DISTINCT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.DivisionID, USACourseFinalTerm.TermId, USATermMaster.TermName, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USACourseSubject.SlOrder, USACourseSubject.CourseSubjectId, " &
                        "IIf(USACourseFinalTerm.InternalMark Is Null,"""",CDbl(USACourseFinalTerm.InternalMark)) AS InternalTotalMark, " &
                        "IIf(USACourseFinalTerm.InternalMaxMark Is Null,0,Round(USACourseFinalTerm.InternalMaxMark)) AS InternalMaxMark, " &
                        "Round(USACourseFinalTerm.InternalMarkInPer) AS InternalPer, USACourseFinalTerm.InternalGradeId, " &
                        "USAGradeMaster.GradeName AS InternalGrade, USACourseSubjectAssessment.ConsiderPromotion" & vbCrLf &
                        "FROM USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN ((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) " &
                        "INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm ON USAGradeMaster.GradeId = USACourseFinalTerm.InternalGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) " &
                        "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseFinalTerm.TermId" & vbCrLf &
                        "WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='Y') AND " & strWhere & ")" & vbCrLf &
                        "ORDER BY USACourseFinalTerm.TermId, Students.ClassNo, Students.Name, USACourseSubject.SlOrder;", conSchool, Nothing)

        ElseIf rbnTerminal.Checked = True Then
            ' Terminal mode uses the same shape with the terminal columns. The grade comes through
            ' a LEFT JOIN, so a subject with no terminal grade still yields a row with an empty
            ' grade.
            StrCheck = "T"
            dt = getDataTable(" SELECT DISTINCT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.DivisionID, USACourseFinalTerm.TermId, USATermMaster.TermName, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder, " &
                         "IIf(USACourseFinalTerm.TerminalMark Is Null,"""",CDbl(USACourseFinalTerm.TerminalMark)) AS TerminalTotal, " &
                        "IIf(USACourseFinalTerm.TerminalMaxMark Is Null,0,Round(USACourseFinalTerm.TerminalMaxMark)) AS TerminalMaxMark, " &
                        "Round(USACourseFinalTerm.TerminalMarkInPer) AS TerminalPer, USACourseFinalTerm.TerminalGradeId, " &
                        "USAGradeMaster.GradeName AS TerminalGrade, USACourseSubjectAssessment.ConsiderPromotion" & vbCrLf &
                        "FROM USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN ((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) " &
                        "INNER JOIN (USACourseFinalTerm LEFT JOIN USAGradeMaster ON USACourseFinalTerm.TerminalGradeId = USAGradeMaster.GradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) " &
                        "ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                        "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseFinalTerm.TermId" & vbCrLf &
                        "WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='Y') AND " & strWhere & ")" & vbCrLf &
                        "ORDER BY USACourseFinalTerm.TermId, Students.ClassNo, Students.Name, USACourseSubject.SlOrder; ", conSchool, Nothing)

            ' Adds per-student, per-term terminal totals only when Show Total is ticked. Columns
            ' added by name alone are String columns, so the numbers are stored as text.
            If chkTotal.Checked = True Then
                dt.Columns.Add("T_Total")
                dt.Columns.Add("T_Perc")
                dt.Columns.Add("T_Grade")
                dt.Columns.Add("T_MaxMark")

                Dim IntTerTotal As Double = 0
                Dim DblTerPer As Double
                Dim StrTerGrad As String
                Dim DblTerMaxMark As Double

                Dim DTTermWise As New DataTable
                Dim DTAdmNo As New DataTable
                Dim DTNew As New DataTable
                ' ToTable(True, ...) returns distinct values, giving one row per term and one per
                ' student. The nested loops then try every student-term pair.
                DTTermWise = dt.DefaultView.ToTable(True, "TermId", "TermName")
                DTAdmNo = dt.DefaultView.ToTable(True, "AdmissionNo")
                Dim intadm As Integer = 0
                For intadm = 0 To DTAdmNo.Rows.Count - 1
                    For intTerm As Integer = 0 To DTTermWise.Rows.Count - 1
                        ' Picks one student's rows for one term. Pairs with no rows are skipped,
                        ' so the totals never cover an empty group.
                        Dim SelDT As DataRow() = dt.Select("AdmissionNo=" & DTAdmNo.Rows(intadm)("AdmissionNo") & " AND TermId=" & DTTermWise.Rows(intTerm)("TermId"))
                        If SelDT.Count > 0 Then
                            DTNew = SelDT.CopyToDataTable
                            For k As Integer = 0 To DTNew.Rows.Count - 1
                                ' Val turns the empty string used for a missing mark into 0, so
                                ' that subject adds nothing to the total while its max mark still
                                ' counts. For example, 40 of 50 and 30 of 50 give a total of 70
                                ' and a max of 100.
                                If IsDBNull(DTNew.Rows(k)("TerminalTotal")) = False Then
                                    IntTerTotal = IntTerTotal + Val(DTNew.Rows(k)("TerminalTotal"))
                                    DblTerMaxMark = DblTerMaxMark + Val(DTNew.Rows(k)("TerminalMaxMark"))

                                End If
                            Next
                            ' A zero total gives 0% and grade "E" without a lookup, which also
                            ' avoids dividing by a max that could be zero.
                            If IntTerTotal = 0 Then
                                DblTerPer = 0
                                StrTerGrad = "E"
                            Else
                                ' In the example, 70 / 100 * 100 = 70, rounded by ourRound. The
                                ' grade is the GradeName whose Min/MaxPercentage range contains
                                ' 70, within the grade type of part 1 of the chosen course.
                                DblTerPer = ourRound((IntTerTotal / DblTerMaxMark) * 100)
                                StrTerGrad = getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & DblTerPer & " And MaxPercentage >= " & DblTerPer & "", Nothing, Nothing)
                            End If
                            ' The group's rows are selected again from dt because DTNew is a copy;
                            ' values set on it would never reach the table given to the report.
                            Dim arr() As DataRow = dt.Select("AdmissionNo=" & DTAdmNo.Rows(intadm)("AdmissionNo") & " AND TermId=" & DTTermWise.Rows(intTerm)("TermId"))
                            For i = 0 To arr.Length - 1
                                arr(i).SetField("T_Total", IntTerTotal)
                                arr(i).SetField("T_Grade", StrTerGrad)
                                arr(i).SetField("T_Perc", DblTerPer)
                                arr(i).SetField("T_MaxMark", DblTerMaxMark)
                            Next
                            ' The accumulators are cleared after each group so the next term
                            ' starts from zero; the reset after the term loop repeats this per
                            ' student.
                            IntTerTotal = 0
                            DblTerMaxMark = 0
                        End If
                    Next
                    IntTerTotal = 0
                    DblTerMaxMark = 0
                Next

            End If

        ElseIf rbnBoth.Checked = True Then
            ' Both mode returns internal, terminal and combined term marks in one row, using three
            ' aliases of USAGradeMaster. The internal and terminal grades use LEFT JOINs, but the
            ' term grade uses an INNER JOIN, so rows with no matching TermGradeId are left out.
            StrCheck = "B"
            dt = getDataTable(" SELECT DISTINCT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.DivisionID, USACourseFinalTerm.TermId, USATermMaster.TermName, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USACourseSubject.SlOrder, USACourseSubject.CourseSubjectId, " &
                    "IIf(USACourseFinalTerm.InternalMark Is Null,"""",CDbl(USACourseFinalTerm.InternalMark)) AS InternalTotalMark, " &
                    "IIf(USACourseFinalTerm.InternalMaxMark Is Null,0,Round(USACourseFinalTerm.InternalMaxMark)) AS InternalMaxMark, " &
                    "Round(USACourseFinalTerm.InternalMarkInPer) AS InternalPer, USACourseFinalTerm.InternalGradeId, USAGradeMaster.GradeName AS InternalGrade, " &
                    "IIf(USACourseFinalTerm.TerminalMark Is Null,"""",CDbl(USACourseFinalTerm.TerminalMark)) AS TerminalTotal, " &
                    "IIf(USACourseFinalTerm.TerminalMaxMark Is Null,0,Round(USACourseFinalTerm.TerminalMaxMark)) AS TerminalMaxMark, " &
                    "Round(USACourseFinalTerm.TerminalMarkInPer) AS TerminalPer, USACourseFinalTerm.TerminalGradeId, " &
                    "USAGradeMaster_1.GradeName AS TerminalGrade, " &
                    "IIf(USACourseFinalTerm.TermMark Is Null,"""",CDbl(USACourseFinalTerm.TermMark)) AS TermTotal, " &
                    "IIf(USACourseFinalTerm.TermMaxMark Is Null,0,Round(USACourseFinalTerm.TermMaxMark)) AS TermMaxMark, " &
                    "Round(USACourseFinalTerm.TermMarkInPer) AS MarkInPer, USACourseFinalTerm.TermGradeId, " &
                    "USAGradeMaster_2.GradeName AS TermGrade, USACourseSubjectAssessment.ConsiderPromotion" & vbCrLf &
                    "FROM USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN ((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) INNER JOIN (((USACourseFinalTerm LEFT JOIN USAGradeMaster ON USACourseFinalTerm.InternalGradeId = USAGradeMaster.GradeId) " &
                    "LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USACourseFinalTerm.TerminalGradeId = USAGradeMaster_1.GradeId) INNER JOIN USAGradeMaster AS USAGradeMaster_2 ON USACourseFinalTerm.TermGradeId = USAGradeMaster_2.GradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) " &
                    "ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                    "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseFinalTerm.TermId" & vbCrLf &
                    "WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='Y') AND " & strWhere & ")" & vbCrLf &
                    "ORDER BY USACourseFinalTerm.TermId, Students.ClassNo, Students.Name, USACourseSubject.SlOrder;", conSchool, Nothing)

            ' In this mode the overall columns are always added and filled, whether or not any
            ' check box is ticked. Like the terminal totals, they are String columns.
            dt.Columns.Add("O_Total")
            dt.Columns.Add("Tot_MaxMark")
            dt.Columns.Add("O_Perc")
            dt.Columns.Add("O_Termgrade")
            dtTerm = dt.DefaultView.ToTable(True, "TermId", "TermName")
            dtAdm = dt.DefaultView.ToTable(True, "AdmissionNo")

            For intAdm As Integer = 0 To dtAdm.Rows.Count - 1
                For intTerm As Integer = 0 To dtTerm.Rows.Count - 1
                    SelectedDT = dt.Select("AdmissionNo=" & dtAdm.Rows(intAdm)("AdmissionNo") & " AND TermId=" & dtTerm.Rows(intTerm)("TermId"))
                    If SelectedDT.Count > 0 Then
                        dtAdmWise = SelectedDT.CopyToDataTable
                        For j As Integer = 0 To dtAdmWise.Rows.Count - 1
                            ' Sums the combined term marks of one student in one term; Val turns
                            ' an empty mark into 0.
                            IntTotal = IntTotal + Val(dtAdmWise.Rows(j)("TermTotal"))
                        Next
                        ' Compute returns the column sum for the copied group. For example, two
                        ' subjects with max 50 each give 100, which is kept in the public
                        ' Tot_MaxMark.
                        Tot_MaxMark = dtAdmWise.Compute("SUM(TermMaxMark)", "")
                        If IntTotal = 0 Then
                            DblPer = 0
                            StrGrade = "E"
                        Else
                            ' Example: term marks of 45 and 38 out of 100 give 83%. The grade is
                            ' looked up in the same way as in terminal mode.
                            DblPer = ourRound((IntTotal / Tot_MaxMark) * 100)
                            StrGrade = getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & DblPer & " And MaxPercentage >= " & DblPer & "", Nothing, Nothing)
                        End If
                        ' As in terminal mode, the write-back goes to the rows of dt and not to
                        ' the copy in dtAdmWise.
                        Dim arr() As DataRow = dt.Select("AdmissionNo=" & dtAdm.Rows(intAdm)("AdmissionNo") & " AND TermId=" & dtTerm.Rows(intTerm)("TermId"))
                        For i = 0 To arr.Length - 1
                            arr(i).SetField("O_Total", IntTotal)
                            arr(i).SetField("O_Perc", DblPer)
                            arr(i).SetField("O_Termgrade", StrGrade)
                            arr(i).SetField("Tot_MaxMark", Tot_MaxMark)
                        Next
                    End If
                    ' IntTotal is reset per group. Tot_MaxMark needs no reset, because Compute
                    ' replaces it for each group.
                    IntTotal = 0
                Next
            Next

        ElseIf rbnOverAll.Checked = True Then
            ' Overall mode returns only the combined term mark, max, percentage and grade. The
            ' grade table is on the left of a RIGHT JOIN, so term rows without a grade are kept.
            StrCheck = "O"
            dt = getDataTable("  SELECT DISTINCT Students.AdmissionNo, Students.ClassNo, Students.Name, Students.DivisionID, USACourseFinalTerm.TermId, USATermMaster.TermName, USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USASubjectMaster.ShortName, USACourseSubject.SlOrder, USACourseSubject.CourseSubjectId, " &
                        "IIf(USACourseFinalTerm.TermMark Is Null,"""",CDbl(USACourseFinalTerm.TermMark)) AS TermTotal, " &
                        "IIf(USACourseFinalTerm.TermMaxMark Is Null,0,Round(USACourseFinalTerm.TermMaxMark)) AS TermMaxMark, " &
                        "Round(USACourseFinalTerm.TermMarkInPer) AS MarkInPer, " &
                        "USACourseFinalTerm.TermGradeId, USAGradeMaster.GradeName AS TermGrade, USACourseSubjectAssessment.ConsiderPromotion" & vbCrLf &
                        "FROM USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN ((USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) " &
                        "INNER JOIN (USAGradeMaster RIGHT JOIN USACourseFinalTerm ON USAGradeMaster.GradeId = USACourseFinalTerm.TermGradeId) ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) " &
                        "INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON " &
                        "USATermMaster.TermId = USACourseFinalTerm.TermId" & vbCrLf &
                        "WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='Y') AND " & strWhere & ")" & vbCrLf &
                        "ORDER BY USACourseFinalTerm.TermId, Students.ClassNo, Students.Name, USACourseSubject.SlOrder; ", conSchool, Nothing)

            ' Same per-student, per-term total, percentage and grade computation as in both mode,
            ' with identical column names for the report.
            dt.Columns.Add("O_Total")
            dt.Columns.Add("O_Perc")
            dt.Columns.Add("O_Termgrade")
            dt.Columns.Add("Tot_MaxMark")

            dtTerm = dt.DefaultView.ToTable(True, "TermId", "TermName")
            dtAdm = dt.DefaultView.ToTable(True, "AdmissionNo")

            For intAdm As Integer = 0 To dtAdm.Rows.Count - 1
                For intTerm As Integer = 0 To dtTerm.Rows.Count - 1
                    SelectedDT = dt.Select("AdmissionNo=" & dtAdm.Rows(intAdm)("AdmissionNo") & " AND TermId=" & dtTerm.Rows(intTerm)("TermId"))
                    If SelectedDT.Count > 0 Then
                        dtAdmWise = SelectedDT.CopyToDataTable()
                        For j As Integer = 0 To dtAdmWise.Rows.Count - 1
                            IntTotal = IntTotal + Val(dtAdmWise.Rows(j)("TermTotal"))
                        Next
                        Tot_MaxMark = dtAdmWise.Compute("SUM(TermMaxMark)", "")
                        If IntTotal = 0 Then
                            DblPer = 0
                            StrGrade = "E"
                        Else
                            DblPer = ourRound((IntTotal / Tot_MaxMark) * 100)
                            StrGrade = getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & DblPer & " And MaxPercentage >= " & DblPer & "", Nothing, Nothing)
                        End If

                        Dim arr() As DataRow = dt.Select("AdmissionNo=" & dtAdm.Rows(intAdm)("AdmissionNo") & " AND TermId=" & dtTerm.Rows(intTerm)("TermId"))
                        For i = 0 To arr.Length - 1
                            arr(i).SetField("O_Total", IntTotal)
                            arr(i).SetField("O_Perc", DblPer)
                            arr(i).SetField("O_Termgrade", StrGrade)
                            arr(i).SetField("Tot_MaxMark", Tot_MaxMark)
                        Next
                    End If
                    IntTotal = 0
                Next
            Next

        End If


        ' The keys are the parameter names passed to ViewRpt along with the table under the
        ' dataset name dsOverAllReport. StrCheck, StrMarkOnly and StrTotal carry the current mode
        ' and check box states.
        If dt.Rows.Count > 0 Then
            Dim prmList As New Hashtable
            prmList.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            prmList.Add("StrPlace", gSchoolPlace)
            prmList.Add("StrCourse", cboCourse.Text)
            prmList.Add("StrDivision", cboDivision.Text)
            prmList.Add("StrTerm", StrTerm)
            prmList.Add("StrCheck", StrCheck)
            prmList.Add("StrMarkOnly", StrMarkOnly)
            prmList.Add("StrTotal", StrTotal)

            ViewRpt(rvOverAll, dt, "dsOverAllReport", "rdlcOverAllReport.rdlc", prmList)
            rvOverAll.Visible = True
        Else
            ' An empty result hides any earlier report and tells the user that nothing matched.
            rvOverAll.Visible = False
            uMsgE("No Data For Specified Condition")
        End If
    End Sub

#End Region

#Region "Form & Control Events"

    ''' <summary>
    ''' Startup: combos filled and defaults set by init. The Total check box stays hidden until
    ''' terminal mode is chosen.
    ''' </summary>
    Private Sub frmOverAllReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            init()
            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"
            chkTotal.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the user is on the course combo, so selection changes raised while the list
    ''' is bound in code do not trigger refills.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If IsNothing(Me.ActiveControl) Then Exit Sub
            If Me.ActiveControl.Name <> "cboCourse" Then Exit Sub
            ' Division and term both depend on the course, so both are reloaded and any shown
            ' report is hidden.
            If cboCourse.SelectedValue <> Nothing Then
                fillDivision()
                fillTerm()
                rvOverAll.Visible = False
                cboCourse.Focus()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Whatever the guard decides, a change of division always ends with the viewer hidden.
    ''' </summary>
    Private Sub cboDivision_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDivision.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "CboDivision" AndAlso cboDivision.SelectedValue <> Nothing Then
                rvOverAll.Visible = False
                cboDivision.Focus()
            End If
            rvOverAll.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try block, unlike the other handlers; any term change hides the viewer.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTerm.SelectedIndexChanged
        If Not IsNothing(Me.ActiveControl) AndAlso Me.ActiveControl.Name = "cboTerm" AndAlso cboTerm.SelectedValue <> -99999 Then
            rvOverAll.Visible = False
            cboTerm.Focus()
        End If
        rvOverAll.Visible = False
    End Sub

    ''' <summary>
    ''' Switching modes raises this event on the button losing its check as well as on the one
    ''' gaining it. Each handler therefore sets bold for the checked state and regular otherwise,
    ''' and clears Mark Only when its mode becomes active.
    ''' </summary>
    Private Sub rbnInternal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnInternal.CheckedChanged
        Try
            If rbnInternal.Checked = True Then
                StrCheck = "I"
                chkMarkOnly.Checked = False
                rbnInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            Else
                rbnInternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
            rvOverAll.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Terminal is the only mode that shows the Total check box. It is unchecked on entry, which
    ''' sets StrTotal to "NO" through its handler if it was ticked. The box is hidden again when
    ''' another mode is chosen.
    ''' </summary>
    Private Sub rbnTerminal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnTerminal.CheckedChanged
        Try
            If rbnTerminal.Checked = True Then
                StrCheck = "T"
                chkTotal.Visible = True
                chkTotal.Checked = False
                chkMarkOnly.Checked = False
                rbnTerminal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            Else
                rbnTerminal.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
                chkTotal.Visible = False
            End If
            rvOverAll.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the other mode buttons, setting StrCheck to "B".
    ''' </summary>
    Private Sub rbnBoth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnBoth.CheckedChanged
        Try
            If rbnBoth.Checked = True Then
                StrCheck = "B"
                chkMarkOnly.Checked = False
                rbnBoth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            Else
                rbnBoth.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
            rvOverAll.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern, setting StrCheck to "O".
    ''' </summary>
    Private Sub rbnOverAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbnOverAll.CheckedChanged
        Try
            If rbnOverAll.Checked = True Then
                StrCheck = "O"
                chkMarkOnly.Checked = False
                rbnOverAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
            Else
                rbnOverAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular)
            End If
            rvOverAll.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The report is built only after validation succeeds. Any exception from the queries or the
    ''' report goes to errorTrap instead of escaping the handler.
    ''' </summary>
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            If isValidView() Then viewReport()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The wait cursor is restored on both the success and the error path.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor
            refreshForm()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cursor is restored in both paths, matching the Refresh handler.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Close()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' KeyValue 13 is Enter. Enter moves focus from course to division to term to the Internal
    ''' button, and from any mode button to View.
    ''' </summary>
    Private Sub cboCourse_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = 13 Then
            cboDivision.Focus()
        End If
    End Sub

    Private Sub cboDivision_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboDivision.KeyDown
        If e.KeyValue = 13 Then
            cboTerm.Focus()
        End If
    End Sub

    Private Sub cboTerm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = 13 Then
            rbnInternal.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter on a mode button goes straight to View, skipping the other modes.
    ''' </summary>
    Private Sub rbnInternal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnInternal.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub

    Private Sub rbnTerminal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnTerminal.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub

    Private Sub rbnBoth_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnBoth.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub

    Private Sub rbnOverAll_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rbnOverAll.KeyDown
        If e.KeyValue = 13 Then
            btnView.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Maps the check box to the "YES"/"NO" text that the report parameter expects, and hides the
    ''' current report.
    ''' </summary>
    Private Sub chkMarkOnly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMarkOnly.CheckedChanged
        Try
            If chkMarkOnly.Checked = True Then
                StrMarkOnly = "YES"
            Else
                StrMarkOnly = "NO"
            End If
            rvOverAll.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Handles chkTotal. Its value is read in viewReport only in terminal mode, where it decides
    ''' whether the T_ total columns are added.
    ''' </summary>
    Private Sub chkShowTotal_CheckedChanged(sender As Object, e As EventArgs) Handles chkTotal.CheckedChanged
        Try
            If chkTotal.Checked = True Then
                StrTotal = "YES"
            Else
                StrTotal = "NO"
            End If
            rvOverAll.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

End Class
