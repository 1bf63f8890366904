Imports Microsoft.Reporting.WinForms
Imports Xunit

''' <summary>
''' Reports on settings and mark entry. Each test starts behind the licence check, runs the
''' patch (USA* tables), adds one course with division A, two students, a Part-1 subject with one
''' assessment (maximum 25) and the marks 18 and 20.5 entered for it, then opens the report the way
''' its menu handler does, refuses the empty selection and views the chosen one.
''' </summary>
Public Class ReportsTests
    ''' <summary>
    ''' Every key is the same number because each belongs to a different table, so the values never
    ''' collide. Tests that need a second row in one of these tables use 802 to 806 instead.
    ''' </summary>
    Const CourseId As Integer = 801, DivisionId As Integer = 801, CoursePartId As Integer = 801, SubjectId As Integer = 801
    Const CourseSubjectId As Integer = 801, CourseSubjectAssessmentId As Integer = 801, AssessmentId As Integer = 801
    Const TermId As Integer = 801, TrialId As Integer = 801, CourseSubjectTrialId As Integer = 801

    ''' <summary>
    ''' The rows go in parent-before-child order. Course and division come first, then the students
    ''' who point at them, then the grade scale and the Part-1 course part that uses it. After that
    ''' come the subject, its assessment at weightage 100 and the trial in Term 1 with maximum 25.
    ''' The entry header, its division and user record, and one detail row per student close the
    ''' chain. Other helpers and tests add rows that refer to these ids, so this must run first.
    ''' </summary>
    Private Shared Sub StartWithMarks()
        StartPatched()
        Exec("INSERT INTO Courses (CourseID, Description, CourseOrder) VALUES (?,?,?)", CourseId, "Class X", 1)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (?,?,?,?)", DivisionId, CourseId, "A", 1)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 8001, "8001", "Anu", 1, CourseId, DivisionId, False)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 8002, "8002", "Biju", 2, CourseId, DivisionId, False)
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 801, "Scale")
        ' The two grades together span 0 to 100 percent: A from 75 to 100 (8011) and B from 0 to
        ' 74.99 (8012).
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 8011, 1, "A", 801, 2, 75, 100)
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 8012, 2, "B", 801, 1, 0, 74.99)
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", CoursePartId, CourseId, CInt(gcnstPart1Id), 801, "M")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", SubjectId, "Maths", "MAT", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", CourseSubjectId, CoursePartId, SubjectId, 1, "Y")
        Exec("INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (?,?,?,?)", AssessmentId, "Periodic Test", "PT", "I")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, 100, 1, "Y")
        Exec("INSERT INTO USATermMaster (TermId, TermName, TermOrder) VALUES (?,?,?)", TermId, "Term 1", 1)
        Exec("INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (?,?,?)", TrialId, "PT 1", AssessmentId)
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, 1, 25)
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 801, CourseSubjectTrialId, CourseSubjectId, TermId)
        Exec("INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate) VALUES (?,?,?,?,?)", 801, 801, DivisionId, 1, Date.Today)
        ' Mark and percentage are stored as given, not computed. 18 out of 25 gives 18/25*100 =
        ' 72, which falls in B's 0 to 74.99 band, hence GradeId 8012. For Biju, 20.5 of 25 gives
        ' 82, which is A (8011).
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 8001, 801, 8001, 18, 72, 8012, "P")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 8002, 801, 8002, 20.5, 82, 8011, "P")
    End Sub

    ''' <summary>Picks a value as the user does: the list is the active control while it changes.</summary>
    Private Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        frm.ActiveControl = cbo
        cbo.SelectedValue = value
    End Sub

    ''' <summary>
    ''' The assertion runs before indexing so that a form which refused the selection fails with its
    ''' collected messages, not with an index error. The cast assumes the report was bound to a
    ''' DataTable. The index picks one data source when a report has several.
    ''' </summary>
    Private Shared Function ReportRows(rv As ReportViewer, Optional index As Integer = 0) As DataTable
        Assert.True(rv.LocalReport.DataSources.Count > index, "no report; messages: " & String.Join(" | ", Messages))
        Return CType(rv.LocalReport.DataSources(index).Value, DataTable)
    End Function

    <Fact>
    Public Sub AssessmentMarkEntryReport_ShowsTheEnteredMarks()
        StartWithMarks()
        Dim frm = Open(New frmTrialMarkEntryRpt)
        ' The first click has nothing chosen, so the form must answer with its prompt and not
        ' build a report.
        frm.btnView.PerformClick()
        ' Assert.Contains on the message collection needs exact equality with one message. The
        ' text here has no leading space, while several other forms below prompt with " Select
        ' Course".
        Assert.Contains("Select Course", Messages)
        ' The picks go from course down to trial. A list only selects a value that is among its
        ' items, so each list needs its parent chosen first.
        Choose(frm, frm.cboCourse, CourseId)
        Choose(frm, frm.CboDivison, DivisionId)
        Choose(frm, frm.cboSubject, CourseSubjectId)
        Choose(frm, frm.cboAssessment, AssessmentId)
        Choose(frm, frm.cboTerm, TermId)
        Choose(frm, frm.cboTrial, TrialId)
        frm.btnView.PerformClick()
        ' Column 4 of the grid holds the student name. Only the first two rows are compared, so
        ' any later rows in the grid do not affect the check.
        Dim names = frm.dgvTrialMarkEntryRpt.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(4).Value)).ToList()
        Assert.Equal({"Anu", "Biju"}, names.Take(2))
        ' Row 1 is Biju (class number 2). The check looks for any cell whose text is 20.5, so it
        ' holds wherever the mark column sits and confirms the half mark is not rounded.
        Assert.Contains(frm.dgvTrialMarkEntryRpt.Rows(1).Cells.Cast(Of DataGridViewCell), Function(c) Convert.ToString(c.Value) = "20.5")
        frm.Close()
    End Sub

    <Fact>
    Public Sub CourseSubjectAssessmentReport_ListsTheSettings()
        StartWithMarks()
        Dim frm = Open(New frmSubjectAssessmentTrialRpt)
        frm.btnView.PerformClick()
        ' This form's prompt begins with a space, and the equality check must match it exactly.
        Assert.Contains(" Select Course", Messages)
        Choose(frm, frm.cboCourse, CourseId)
        frm.btnView.PerformClick()
        Dim rows = ReportRows(frm.rptviewerSubjectAssessmentTrial)
        ' Exactly one row is expected, because the course has one subject with one assessment
        ' holding one trial.
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal("PT 1", CStr(rows.Rows(0)("TrialName")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ToolMarkEntryReport_RefusesAnIncompleteSelection()
        StartWithMarks()
        Dim frm = Open(New frmToolRpt)
        frm.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        Choose(frm, frm.cboCourse, CourseId)
        frm.btnView.PerformClick()
        Assert.Contains("Select Divison", Messages)
        ' Besides the expected prompts, no message may come from an exception or a rejected value
        ' while the form handles a selection that stops at the course.
        Assert.Empty(Messages.Where(Function(m) m.Contains("Exception") OrElse m.Contains("not valid")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub MarkEntryMissingReport_RefusesAnIncompleteSelection()
        StartWithMarks()
        Dim frm = Open(New frmMarkEntryMissingRpt)
        frm.btnView.PerformClick()
        ' Same leading space as the other prompt on this form, checked by exact match.
        Assert.Contains(" Select Course", Messages)
        Choose(frm, frm.cboCourse, CourseId)
        frm.btnView.PerformClick()
        Assert.Contains(" Select Part", Messages)
        ' The viewer stays hidden while the selection is incomplete.
        Assert.False(frm.ReportViewer1.Visible)
        frm.Close()
    End Sub
    ''' <summary>Picks each (combo, value) pair in turn as the user does, then clicks the form's View button.</summary>
    Private Shared Sub ChooseAndView(frm As Form, btnView As Button, ParamArray picks() As Object)
        ' The picks alternate list and value, so the array length must be even; an odd count fails
        ' on picks(i + 1). For example, (cboCourse, 801, cboTerm, 801) runs with i = 0 and i = 2.
        For i As Integer = 0 To picks.Length - 1 Step 2
            Choose(frm, CType(picks(i), ComboBox), picks(i + 1))
            ' This processes pending window messages so that any work posted by the selection
            ' change finishes before the next list is set or View is clicked.
            Application.DoEvents()
        Next
        btnView.PerformClick()
    End Sub

    <Fact>
    Public Sub StudentOptionsReport_ListsEachStudentsOption()
        StartWithMarks()
        ' Subject 802 carries status "O" and becomes course subject 802. Hindi and French have
        ' status "N" and only appear through the student option rows, which give Anu Hindi and
        ' Biju French under course subject 802.
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 802, "Second Language", "SL", "O")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 803, "Hindi", "HIN", "N")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 804, "French", "FRE", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 802, CoursePartId, 802, 2, "Y")
        Exec("INSERT INTO USAStudentOptions (OptionId, AdmissionNo, CourseSubjectId, SubjectId) VALUES (?,?,?,?)", 801, 8001, 802, 803)
        Exec("INSERT INTO USAStudentOptions (OptionId, AdmissionNo, CourseSubjectId, SubjectId) VALUES (?,?,?,?)", 802, 8002, 802, 804)
        Dim frm = Open(New frmStudentOptionsRpt)
        frm.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId)
        Dim rows = ReportRows(frm.rvStudentOptions)
        ' The sequence check requires exactly two rows, in the order Anu then Biju.
        Assert.Equal({"Anu:Hindi", "Biju:French"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("Name") & ":" & r("OptionSubject")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub FinalAssessmentSettingsReport_ListsTheTermsAssessments()
        StartWithMarks()
        ' The setting for the Maths assessment in Term 1 uses mode "B" with count 1, and its
        ' detail row names trial PT 1. The assertion below shows the report turns "B" into the
        ' text "Best".
        Exec("INSERT INTO USACourseFinalSetting (FinalSettingId, CourseSubjectAssessmentId, TermId, AvgBestSum, AvgBestCount) VALUES (?,?,?,?,?)", 801, CourseSubjectAssessmentId, TermId, "B", 1)
        Exec("INSERT INTO USACourseFinalSettingDet (FinalSettingDetId, FinalSettingId, TrialId) VALUES (?,?,?)", 801, 801, TrialId)
        Dim frm = Open(New frmFinalAssessmentRpt)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.cboTerm, TermId)
        Dim rows = ReportRows(frm.rptviewerFinalAssessmentRpt)
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal("Maths PT 1 Best", rows.Rows(0)("SubjectName") & " " & rows.Rows(0)("TrialName") & " " & rows.Rows(0)("AvgBestSum"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub AllotmentReport_ListsTheUsersSubjects()
        StartWithMarks()
        ' This allots course subject 801 in division A to user 1, which is the row the report
        ' lists.
        Exec("INSERT INTO USAUserPower (PowerId, UserId, CourseSubjectId, DivisionId) VALUES (?,?,?,?)", 801, 1, CourseSubjectId, DivisionId)
        Dim frm = Open(New frmAllotmentReport)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId)
        Dim rows = ReportRows(frm.rvAllotment)
        Assert.Equal(1, rows.Rows.Count)
        Assert.Contains(rows.Rows(0).ItemArray, Function(v) CStr(If(IsDBNull(v), "", v)) = "Maths")
        frm.Close()
    End Sub

    <Fact>
    Public Sub AllotmentReport_ListsAnOptionalSubjectNoStudentChoseYet()
        StartWithMarks()
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 802, "Second Language", "SL", "O")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 803, "Hindi", "HIN", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 802, CoursePartId, 802, 2, "Y")
        ' The allotment is for course subject 802 with SubjectId 803 (Hindi), and no student
        ' option rows exist. The report must still list the course subject by its own name,
        ' "Second Language". Maths has no allotment here, so it must not appear.
        Exec("INSERT INTO USAUserPower (PowerId, UserId, CourseSubjectId, DivisionId, SubjectId) VALUES (?,?,?,?,?)", 801, 1, 802, DivisionId, 803)
        Dim frm = Open(New frmAllotmentReport)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId)
        Dim rows = ReportRows(frm.rvAllotment)
        ' The form closes before the assertion, so a failed check does not leave it open.
        frm.Close()
        Assert.Equal({"Second Language"}, rows.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("SubjectName"))))
    End Sub

    <Fact>
    Public Sub CourseSubjectToolReport_ListsTheTools()
        StartWithMarks()
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 801, "Oral")
        ' Tool Oral hangs on the Maths PT 1 trial with maximum 10, order 1, and is shown in the
        ' report card.
        Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder, ShowToolInReportCard) VALUES (?,?,?,?,?,?)", 801, CourseSubjectTrialId, 801, 10, 1, "Y")
        Dim frm = Open(New frmCourseSubjectToolReport)
        frm.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.cboPart, CInt(gcnstPart1Id))
        Dim rows = ReportRows(frm.rvCourseSubjectAssesmentTool)
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal("Maths PT 1 Oral", rows.Rows(0)("SubjectName") & " " & rows.Rows(0)("TrialName") & " " & rows.Rows(0)("ToolName"))
        frm.Close()
    End Sub
    ''' <summary>Sub-subject Algebra (maximum 25) of Maths in PT 1 with a tool Oral (maximum 10), allotted to the administrator, with the marks 20 and 15 (tool 8 and 6).</summary>
    Private Shared Sub AddSubSubjectMarks()
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 805, "Algebra", "ALG", "S")
        ' AddToolMarks inserts tool 801 as well, so no test calls both helpers.
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 801, "Oral")
        Exec("INSERT INTO USACourseSubSubjectTrial (CourseSubSubjectTrialId, CourseSubjectTrialId, CourseSubjectId, SubjectId, MaxScore, SubSubjectOrder) VALUES (?,?,?,?,?,?)", 801, CourseSubjectTrialId, CourseSubjectId, 805, 25, 1)
        Exec("INSERT INTO USACourseSubSubjectTrialTool (CourseSubSubjectTrialToolId, CourseSubSubjectTrialId, ToolId, MaxMark, ToolOrder, ShowToolInReportCard) VALUES (?,?,?,?,?,?)", 801, 801, 801, 10, 1, "Y")
        Exec("INSERT INTO USAUserPowerSubSubject (UserPowerSubSubjectId, UserId, CourseSubjectId, DivisionId, SubjectId) VALUES (?,?,?,?,?)", 801, 1, CourseSubjectId, DivisionId, 805)
        Exec("INSERT INTO USASubSubjectTrialMarkEntry (SubSubjectTrialEntryId, CourseSubSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 801, 801, CourseSubjectId, TermId)
        Exec("INSERT INTO USASubSubjectTrialEntryBy (SubSubjectTrialEntryById, SubSubjectTrialEntryId, DivisionId, UserId, EntryDate) VALUES (?,?,?,?,?)", 801, 801, DivisionId, 1, Date.Today)
        ' 20 out of 25 is 80 percent, grade A; 15 out of 25 is 60 percent, grade B. The tool marks
        ' below give 8 of 10 as 80 and 6 of 10 as 60.
        Exec("INSERT INTO USASubSubjectTrialMarkEntryDet (SubSubjectTrialEntryDetId, SubSubjectTrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 801, 801, 8001, 20, 80, 8011, "P")
        Exec("INSERT INTO USASubSubjectTrialMarkEntryDet (SubSubjectTrialEntryDetId, SubSubjectTrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 802, 801, 8002, 15, 60, 8012, "P")
        Exec("INSERT INTO USASubSubjectToolMarkEntryDet (SubSubjectToolEntryDetId, SubSubjectTrialEntryDetId, CourseSubSubjectTrialToolId, Mark, MarkInPer) VALUES (?,?,?,?,?)", 801, 801, 801, 8, 80)
        Exec("INSERT INTO USASubSubjectToolMarkEntryDet (SubSubjectToolEntryDetId, SubSubjectTrialEntryDetId, CourseSubSubjectTrialToolId, Mark, MarkInPer) VALUES (?,?,?,?,?)", 802, 802, 801, 6, 60)
    End Sub

    <Fact>
    Public Sub CourseSubSubjectReport_ListsTheSubSubjects()
        StartWithMarks()
        AddSubSubjectMarks()
        Dim frm = Open(New frmCourseSubSubjectReport)
        frm.btnView.PerformClick()
        Assert.Contains(" Select Course", Messages)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.cboSubject, CourseSubjectId)
        Dim rows = ReportRows(frm.rvCourseSubSubjectReport)
        ' MaxScore is compared through string concatenation, so 25 must come out as "25".
        Assert.Equal("Algebra PT 1 25", rows.Rows(0)("SubjectName") & " " & rows.Rows(0)("TrialName") & " " & rows.Rows(0)("MaxScore"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub CourseSubSubjectToolReport_ListsTheSubSubjectsTools()
        StartWithMarks()
        AddSubSubjectMarks()
        Dim frm = Open(New frmCourseSubSubjectToolReport)
        frm.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ' Term is picked before subject, matching the order in which this form's lists depend on
        ' each other.
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.cboTerm, TermId, frm.cboSubject, CourseSubjectId)
        Dim rows = ReportRows(frm.rvCourseSubSubjectToolReport)
        Assert.Equal("Algebra PT 1 Oral", rows.Rows(0)("SubjectName") & " " & rows.Rows(0)("TrialName") & " " & rows.Rows(0)("ToolName"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub UserwiseSubSubjectAllotmentReport_ListsTheAllotment()
        StartWithMarks()
        AddSubSubjectMarks()
        Dim frm = Open(New frmUserwiseSubSubjectAllotmentReport)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId)
        Dim rows = ReportRows(frm.rvSubSubjectAllotment)
        Assert.Equal("Maths Algebra A", rows.Rows(0)("SubjectName") & " " & rows.Rows(0)("SubSubjectName") & " " & rows.Rows(0)("Division"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub SubSubjectMarkEntryReport_ShowsTheEnteredMarks()
        StartWithMarks()
        AddSubSubjectMarks()
        Dim frm = Open(New frmSubSubjectMarkEntryReport)
        frm.btnView.PerformClick()
        Assert.Contains(" Select Course", Messages)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.cboSubject, CourseSubjectId, frm.cboTerm, TermId)
        Dim rows = ReportRows(frm.rvSubSubjectMarkEntryReport)
        ' Rows with no TrialMark are dropped before comparing, so the report may carry such rows
        ' without failing the test.
        Dim marks = rows.Rows.Cast(Of DataRow).Where(Function(r) Not IsDBNull(r("TrialMark"))).Select(Function(r) r("Name") & ":" & r("TrialMark")).ToList()
        Assert.Contains("Anu:20", marks)
        Assert.Contains("Biju:15", marks)
        frm.Close()
    End Sub

    <Fact>
    Public Sub SubSubjectToolMarkEntryReport_ShowsTheToolMarks()
        StartWithMarks()
        AddSubSubjectMarks()
        Dim frm = Open(New frmSubSubjectToolMarkEntryReport)
        frm.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.cboDivision, DivisionId, frm.cboSubject, CourseSubjectId,
                      frm.cboAssessment, AssessmentId, frm.cboTerm, TermId, frm.cboTrial, TrialId)
        Dim rows = ReportRows(frm.rvSubSubjectToolMarkEnrtyrpt)
        ' Each row's values are joined into one string, so the name can be found whatever column
        ' it sits in. The row count then ties the report to one row per student.
        Dim text = String.Join("|", rows.Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray)))
        Assert.Contains("Anu", text)
        Assert.Equal(2, rows.Rows.Count)
        frm.Close()
    End Sub

    ''' <summary>Opens the format screen as frmGeneralTabulationRpt does before its ShowDialog: the report's contents, the chosen format, the report name.</summary>
    Private Shared Function OpenFormats(formatId As Integer) As FrmCustomFormat
        Dim frm As New FrmCustomFormat
        ' The two lists run in parallel: content id 9 pairs with "Guardian Name", 10 with "Student
        ' Name" and 30 with "Division". That is why saving "Student Name" later stores ContentsId
        ' 10.
        frm.getContents(New ArrayList({CByte(9), CByte(10), CByte(30)}), New ArrayList({"Guardian Name", "Student Name", "Division"}))
        frm.gSelCustomFormatID = formatId
        frm.rptFormName = "frmGeneralTabulationRpt"
        Return Open(frm)
    End Function

    <Fact>
    Public Sub CustomFormat_ListsTheReportsFormatAndRefusesToChangeAReservedOne()
        StartWithMarks()
        ' The format the patch creates loads with the name "Tabulation Analysis" and at least one
        ' selected content.
        Dim frm = OpenFormats(TabulationFormatId())
        Assert.Equal("Tabulation Analysis", frm.cboFormat.Text)
        Assert.NotEmpty(frm.chkSelectedContents.Items)
        frm.Close()
        ' These inserts go straight through conReg and set up format 5 with a single detail row.
        ' Opening it and clicking save must produce the refusal message.
        Dim cmd = conReg.CreateCommand()
        cmd.CommandText = "INSERT INTO CustomSMSFormat (FormatId, RptName, FormatName) VALUES (5, 'frmGeneralTabulationRpt', 'Old')"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "INSERT INTO CustomSMSFormatDet (FormatId, ContentsId, Contents, slOrder, UserAccess) VALUES (5, 1, 'Dear', 1, 'Y')"
        cmd.ExecuteNonQuery()
        frm = OpenFormats(5)
        frm.btnSavFormat.PerformClick()
        Assert.Contains("Modification is not possible for predefined format", Messages)
        frm.Close()
    End Sub

    <Fact>
    Public Sub CustomFormat_SavesTheChosenContents()
        StartWithMarks()
        Dim formatId = TabulationFormatId()
        ' The saved order is captured before editing. After the round trip, the first seeded.Count
        ' ids must be unchanged, so an added content goes at the end and a second save with no
        ' changes keeps the earlier order.
        Dim seeded = SavedOrder(formatId)
        Dim frm = OpenFormats(formatId)
        ' IndexOf finds where the caption sits in the available list. Checking that item and
        ' clicking add moves it into the selected list that gets saved.
        frm.chkContents.SetItemChecked(frm.chkContents.Items.IndexOf("Student Name"), True)
        frm.btnAddContents.PerformClick()
        frm.btnSavFormat.PerformClick()
        Assert.Contains("Saved Sucessfully", Messages)
        frm.Close()
        ' 10 is the id paired with "Student Name" in OpenFormats.
        Assert.Contains(10, SavedOrder(formatId))
        frm = OpenFormats(formatId)
        ' Reopening reads the saved rows back, so the caption must reappear among the selected
        ' contents.
        Assert.Contains("Student Name", frm.chkSelectedContents.Items.Cast(Of Object).Select(Function(o) CStr(o)))
        frm.btnSavFormat.PerformClick()
        frm.Close()
        Assert.Equal(seeded, SavedOrder(formatId).Take(seeded.Count))
    End Sub

    ''' <summary>The format's ContentsIds in their saved order (slOrder).</summary>
    Private Shared Function SavedOrder(formatId As Integer) As List(Of Integer)
        Return getDataTable("SELECT ContentsId FROM CustomSMSFormatDet WHERE FormatId=" & formatId & " ORDER BY slOrder", conReg, Nothing).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToList()
    End Function

    ''' <summary>The format the patch makes for the tabulation report.</summary>
    Private Shared Function TabulationFormatId() As Integer
        ' Rows(0) fails if the patch made no format for this report; if there are several, the
        ' first is used.
        Return CInt(getDataTable("SELECT FormatId FROM CustomSMSFormat WHERE RptName='frmGeneralTabulationRpt'", conReg, Nothing).Rows(0)(0))
    End Function

    ''' <summary>Tool Oral (maximum 10) of Maths in PT 1 with the tool marks 8 and 6, and criterion Fluency (maximum 5) with 4 and 3.</summary>
    Private Shared Sub AddToolMarks()
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 801, "Oral")
        Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder, ShowToolInReportCard) VALUES (?,?,?,?,?,?)", 801, CourseSubjectTrialId, 801, 10, 1, "Y")
        ' The tool marks point at TrialEntryDetId 8001 and 8002 from StartWithMarks, so this
        ' helper must run after it. 8 of 10 is 80 percent, grade A; 6 of 10 is 60, grade B.
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark, MarkInPer, GradeId) VALUES (?,?,?,?,?,?)", 801, 8001, 801, 8, 80, 8011)
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark, MarkInPer, GradeId) VALUES (?,?,?,?,?,?)", 802, 8002, 801, 6, 60, 8012)
        Exec("INSERT INTO USACriteriaMaster (CriteriaId, CriteriaName) VALUES (?,?)", 801, "Fluency")
        Exec("INSERT INTO USACourseSubjectToolCriteria (CourseSubjectToolCriteriaId, CourseSubjectTrialToolId, CriteriaId, MaxMark, CriteriaOrder) VALUES (?,?,?,?,?)", 801, 801, 801, 5, 1)
        ' Fluency has maximum 5, so 4 gives 80 percent (A) and 3 gives 60 (B). Each criterion mark
        ' hangs on the matching tool mark row.
        Exec("INSERT INTO USACriteriaMarkEntryDet (CriteriaEntryDetId, ToolEntryDetId, CourseSubjectToolCriteriaId, Mark, MarkInPer, GradeId) VALUES (?,?,?,?,?,?)", 801, 801, 801, 4, 80, 8011)
        Exec("INSERT INTO USACriteriaMarkEntryDet (CriteriaEntryDetId, ToolEntryDetId, CourseSubjectToolCriteriaId, Mark, MarkInPer, GradeId) VALUES (?,?,?,?,?,?)", 802, 802, 801, 3, 60, 8012)
    End Sub

    ''' <summary>Each grid row's cell texts joined by commas.</summary>
    Private Shared Function GridRows(dgv As DataGridView) As List(Of String)
        ' Convert.ToString turns an empty cell into an empty string, so a blank column still takes
        ' its place between commas.
        Return dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)))).ToList()
    End Function

    <Fact>
    Public Sub ToolMarkEntryReport_ShowsTheToolMarksAndPrints()
        StartWithMarks()
        AddToolMarks()
        ' The default instance from My.Forms is used here. After printing, the test reads the
        ' report form's default instance as well, which is where the printed data lands.
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmToolRpt)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.CboDivison, DivisionId, frm.cboPart, CInt(gcnstPart1Id), frm.cboSubject, CourseSubjectId,
                      frm.cboAssessment, AssessmentId, frm.cboTerm, TermId, frm.cboTrial, TrialId)
        Dim rows = GridRows(frm.dgvToolMarkEntryRpt)
        ' The check is loose: a row must mention Anu and contain the digit 8 anywhere in its
        ' joined text. On failure, the message lists every row and every collected message.
        Assert.True(rows.Any(Function(r) r.Contains("Anu") AndAlso r.Contains("8")), String.Join(" / ", rows) & " messages: " & String.Join(" | ", Messages))
        frm.btnPrint.PerformClick()
        ' Pending messages are processed so the report form opened by print has loaded its data
        ' before it is read.
        Application.DoEvents()
        Dim rpt = Global.RALLEREL.My.MyProject.Forms.rptToolMarkEntry
        Dim dt = ReportRows(rpt.rvToolRpt)
        rpt.Close()
        frm.Close()
        ' The table is read before both forms close, and the assertion runs on that captured
        ' table.
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) r.ItemArray.Contains("Biju"))
    End Sub

    <Fact>
    Public Sub CriteriaReport_ShowsTheCriteriaMarks()
        StartWithMarks()
        AddToolMarks()
        Dim frm = Open(New frmCriteriaReport)
        frm.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.CboDivison, DivisionId, frm.cboPart, CInt(gcnstPart1Id), frm.cboSubject, CourseSubjectId,
                      frm.cboAssessment, AssessmentId, frm.cboTerm, TermId, frm.cboTrial, TrialId, frm.cboAssessmentToolc, 801)
        Dim rows = ReportRows(frm.rvCriteriaRpt)
        frm.Close()
        Assert.Contains(rows.Rows.Cast(Of DataRow), Function(r) r.ItemArray.Contains("Anu") AndAlso r.ItemArray.Any(Function(v) CStr(If(IsDBNull(v), "", v)) = "4"))
    End Sub

    <Fact>
    Public Sub MarkEntryMissingReport_ListsTheStudentWithoutAMark()
        StartWithMarks()
        ' Chinnu is added to division A with no detail row, so Chinnu is the only student missing
        ' a mark. Anu and Biju both have one.
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 8003, "8003", "Chinnu", 3, CourseId, DivisionId, False)
        Dim frm = Open(New frmMarkEntryMissingRpt)
        ' The student-wise mode is switched on before the picks, so the report lists students, not
        ' just subjects.
        frm.chkbxStudWise.Checked = True
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.cboDivision, DivisionId, frm.cboPart, CInt(gcnstPart1Id), frm.cboSubject, CourseSubjectId,
                      frm.cboAssessment, AssessmentId, frm.cboTerm, TermId, frm.cboTrial, TrialId)
        Assert.True(frm.ReportViewer1.LocalReport.DataSources.Count > 0, "no report; messages: " & String.Join(" | ", Messages))
        ' Rows from every data source are gathered, so the name is found whichever table of the
        ' report holds it.
        Dim all = Enumerable.Range(0, frm.ReportViewer1.LocalReport.DataSources.Count).SelectMany(Function(i) ReportRows(frm.ReportViewer1, i).Rows.Cast(Of DataRow)).ToList()
        frm.Close()
        Assert.Contains(all, Function(r) r.ItemArray.Contains("Chinnu"))
        Assert.DoesNotContain(all, Function(r) r.ItemArray.Contains("Anu"))
    End Sub

    <Fact>
    Public Sub RemarksEntryReport_ShowsEachStudentsRemark()
        StartWithMarks()
        ' Only Anu gets a remark for the trial in Term 1 under the trial category.
        Exec("INSERT INTO USATrialRemarksEntry (RemarksEntryId, AdmissionNo, TrialId, TrialRemarks, CategoryId, TermId) VALUES (?,?,?,?,?,?)", 801, 8001, TrialId, "Good work.", CInt(genumRemarksCategory.RmCatTrial), TermId)
        Dim frm = Open(New frmRemarksEntryReport)
        frm.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.cboCategory, CInt(genumRemarksCategory.RmCatTrial), frm.cboTerm, TermId, frm.cboPeriodical, TrialId)
        Dim rows = ReportRows(frm.rvRemarksEntryRpt)
        frm.Close()
        ' Biju has no remark row yet must still appear, with an empty remark after the colon.
        Assert.Equal({"Anu:Good work.", "Biju:"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("Name") & ":" & r("TrialRemarks")))
    End Sub

    <Fact>
    Public Sub CoScholasticReport_ShowsTheEnteredGradesAndPrints()
        StartWithMarks()
        ' A second course part (Part 2) with entry method "G" uses the same grade scale. Its Art
        ' trial has maximum 2, and its detail rows store only a GradeId and no mark: A for Anu, B
        ' for Biju.
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", 802, CourseId, CInt(gcnstPart2Id), 801, "G")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 806, "Art", "ART", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 806, 802, 806, 1, "Y")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 806, 806, AssessmentId, 100, 1, "Y")
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", 806, 806, TermId, TrialId, 1, 2)
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 806, 806, 806, TermId)
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, GradeId, Attendance) VALUES (?,?,?,?,?)", 8061, 806, 8001, 8011, "P")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, GradeId, Attendance) VALUES (?,?,?,?,?)", 8062, 806, 8002, 8012, "P")
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmco_scholasticAssessmentRpt)
        frm.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId, frm.CboDivison, DivisionId, frm.cboPart, CInt(gcnstPart2Id), frm.cboSubject, 806,
                      frm.cboAssessment, AssessmentId, frm.cboTerm, TermId, frm.cboTrial, TrialId)
        Dim rows = GridRows(frm.dgvTrialMarkEntryRpt)
        ' The grade is the last grid column, so each student's joined row must end in ",A" or
        ' ",B".
        Assert.True(rows.Any(Function(r) r.Contains("Anu") AndAlso r.EndsWith(",A")) AndAlso rows.Any(Function(r) r.Contains("Biju") AndAlso r.EndsWith(",B")), String.Join(" / ", rows) & " messages: " & String.Join(" | ", Messages))
        frm.btnPrint.PerformClick()
        Application.DoEvents()
        Dim rpt = Global.RALLEREL.My.MyProject.Forms.rptTrialMarkEntry
        Dim dt = ReportRows(rpt.rvTrialMarkEntry)
        rpt.Close()
        frm.Close()
        ' The printed report must carry the grade by name: Biju with "B".
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) r("Name").Equals("Biju") AndAlso r("GradeName").Equals("B"))
    End Sub

    <Fact>
    Public Sub OnlineMarkEntryUploadReport_ListsTheUploadedAssessment()
        StartWithMarks()
        Exec("INSERT INTO USAUserPower (PowerId, UserId, CourseSubjectId, DivisionId) VALUES (?,?,?,?)", 801, 1, CourseSubjectId, DivisionId)
        ' A single upload row for Maths PT 1 in division A, with status "Y" and user 1, matching
        ' the allotment inserted just above.
        Exec("INSERT INTO USAUploadMark (UploadId, DivisionId, CourseSubjectId, TermId, TrialId, UploadStatus, UserId) VALUES (?,?,?,?,?,?,?)", 801, DivisionId, CourseSubjectId, TermId, TrialId, "Y", 1)
        Dim frm = Open(New frmOnlineMarkEntryUploadRpt)
        ChooseAndView(frm, frm.btnView, frm.cboCourse, CourseId)
        Dim rows = ReportRows(frm.rvUploadRpt)
        frm.Close()
        ' One row must carry both the subject name and the trial name.
        Assert.Contains(rows.Rows.Cast(Of DataRow), Function(r) r.ItemArray.Contains("Maths") AndAlso r.ItemArray.Contains("PT 1"))
    End Sub
End Class
