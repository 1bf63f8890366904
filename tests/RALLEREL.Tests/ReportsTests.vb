Imports Microsoft.Reporting.WinForms
Imports Xunit

''' <summary>
''' Reports on settings and mark entry (issue 15). Each test starts behind the licence check, runs the
''' patch (USA* tables), adds one course with division A, two students, a Part-1 subject with one
''' assessment (maximum 25) and the marks 18 and 20.5 entered for it, then opens the report the way
''' its menu handler does, refuses the empty selection and views the chosen one.
''' </summary>
Public Class ReportsTests
    Const CourseId As Integer = 801, DivisionId As Integer = 801, CoursePartId As Integer = 801, SubjectId As Integer = 801
    Const CourseSubjectId As Integer = 801, CourseSubjectAssessmentId As Integer = 801, AssessmentId As Integer = 801
    Const TermId As Integer = 801, TrialId As Integer = 801, CourseSubjectTrialId As Integer = 801

    Private Shared Sub StartWithMarks()
        StartPatched()
        Exec("INSERT INTO Courses (CourseID, Description, CourseOrder) VALUES (?,?,?)", CourseId, "Class X", 1)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (?,?,?,?)", DivisionId, CourseId, "A", 1)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 8001, "8001", "Anu", 1, CourseId, DivisionId, False)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 8002, "8002", "Biju", 2, CourseId, DivisionId, False)
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 801, "Scale")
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
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 8001, 801, 8001, 18, 72, 8012, "P")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 8002, 801, 8002, 20.5, 82, 8011, "P")
    End Sub

    ''' <summary>Opens a report as MainMenu's handlers do (the form's default instance, shown).</summary>
    Private Shared Function Open(Of T As Form)(frm As T) As T
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Picks a value as the user does: the list is the active control while it changes.</summary>
    Private Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        frm.ActiveControl = cbo
        cbo.SelectedValue = value
    End Sub

    Private Shared Function ReportRows(rv As ReportViewer, Optional index As Integer = 0) As DataTable
        Return CType(rv.LocalReport.DataSources(index).Value, DataTable)
    End Function

    <Fact>
    Public Sub AssessmentMarkEntryReport_ShowsTheEnteredMarks()
        StartWithMarks()
        Dim frm = Open(New frmTrialMarkEntryRpt)
        frm.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        Choose(frm, frm.cboCourse, CourseId)
        Choose(frm, frm.CboDivison, DivisionId)
        Choose(frm, frm.cboSubject, CourseSubjectId)
        Choose(frm, frm.cboAssessment, AssessmentId)
        Choose(frm, frm.cboTerm, TermId)
        Choose(frm, frm.cboTrial, TrialId)
        frm.btnView.PerformClick()
        Dim names = frm.dgvTrialMarkEntryRpt.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(4).Value)).ToList()
        Assert.Equal({"Anu", "Biju"}, names.Take(2))
        Assert.Contains(frm.dgvTrialMarkEntryRpt.Rows(1).Cells.Cast(Of DataGridViewCell), Function(c) Convert.ToString(c.Value) = "20.5")
        frm.Close()
    End Sub

    <Fact>
    Public Sub CourseSubjectAssessmentReport_ListsTheSettings()
        StartWithMarks()
        Dim frm = Open(New frmSubjectAssessmentTrialRpt)
        frm.btnView.PerformClick()
        Assert.Contains(" Select Course", Messages)
        Choose(frm, frm.cboCourse, CourseId)
        frm.btnView.PerformClick()
        Dim rows = ReportRows(frm.rptviewerSubjectAssessmentTrial)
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
        Assert.Empty(Messages.Where(Function(m) m.Contains("Exception") OrElse m.Contains("not valid")))
        frm.Close()
    End Sub

    <Fact>
    Public Sub MarkEntryMissingReport_RefusesAnIncompleteSelection()
        StartWithMarks()
        Dim frm = Open(New frmMarkEntryMissingRpt)
        frm.btnView.PerformClick()
        Assert.Contains(" Select Course", Messages)
        Choose(frm, frm.cboCourse, CourseId)
        frm.btnView.PerformClick()
        Assert.Contains(" Select Part", Messages)
        Assert.False(frm.ReportViewer1.Visible)
        frm.Close()
    End Sub
End Class
