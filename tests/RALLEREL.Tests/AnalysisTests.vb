Imports RALLEREL
Imports Xunit

''' <summary>
''' Reports: analysis (issue 16) and Graphs (issue 17): one short test a job, through the form's own
''' buttons, behind the licence check (TestData.StartBehindLicenceCheck, then frmPatch.runPatch for
''' the USA* tables). Each test adds its own course settings and marks with plain SQL: one course and
''' division, two students, one Part-1 subject with one assessment (maximum 25) in one term, and the
''' marks 20 and 10.
''' </summary>
Public Class AnalysisTests
    Const CourseId As Integer = 901, DivisionId As Integer = 901, CoursePartId As Integer = 901
    Const CourseSubjectId As Integer = 901, CourseSubjectAssessmentId As Integer = 901, AssessmentId As Integer = 901
    Const TermId As Integer = 901, TrialId As Integer = 901, CourseSubjectTrialId As Integer = 901

    ''' <summary>Fresh data behind the licence check, the patch's tables, one course's settings and marks.</summary>
    Private Shared Sub Start()
        StartPatched()
        Exec("INSERT INTO Courses (CourseID, Description, CourseOrder) VALUES (?,?,?)", CourseId, "Test Course", 1)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (?,?,?,?)", DivisionId, CourseId, "A", 1)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 9001, "9001", "Anu", 1, CourseId, DivisionId, False)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 9002, "9002", "Biju", 2, CourseId, DivisionId, False)
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 901, "Test Scale")
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9011, 1, "A", 901, 2, 50, 100)
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9012, 2, "B", 901, 1, 0, 49.99)
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", CoursePartId, CourseId, CInt(gcnstPart1Id), 901, "M")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 901, "Test Subject", "TST", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", CourseSubjectId, CoursePartId, 901, 1, "Y")
        Exec("INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (?,?,?,?)", AssessmentId, "Test Assessment", "TA", "I")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, 100, 1, "Y")
        Exec("INSERT INTO USATermMaster (TermId, TermName, TermOrder) VALUES (?,?,?)", TermId, "Test Term", 1)
        Exec("INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (?,?,?)", TrialId, "Unit Test 1", AssessmentId)
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, 1, 25)
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 901, CourseSubjectTrialId, CourseSubjectId, TermId)
        Exec("INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate) VALUES (?,?,?,?,?)", 901, 901, DivisionId, 1, Date.Today)
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, Attendance) VALUES (?,?,?,?,?,?)", 9011, 901, 9001, 20, 80, "P")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, Attendance) VALUES (?,?,?,?,?,?)", 9012, 901, 9002, 10, 40, "P")
    End Sub

    ''' <summary>Opens a form the way its MainMenu handler does (Show, BringToFront).</summary>
    Private Shared Function Open(Of T As Form)(ByVal f As T) As T
        f.Show()
        f.BringToFront()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Picks a value as the user does (the combo has the focus, so its handlers go on).</summary>
    Private Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        frm.ActiveControl = cbo
        cbo.SelectedValue = value
        Application.DoEvents()
    End Sub

    ''' <summary>The rows of the report's first data source.</summary>
    Private Shared Function ReportRows(rv As Microsoft.Reporting.WinForms.ReportViewer) As DataTable
        Assert.True(rv.LocalReport.DataSources.Count > 0, "no report; messages: " & String.Join(" | ", TestData.Messages))
        Return CType(rv.LocalReport.DataSources(0).Value, DataTable)
    End Function

    <Fact>
    Public Sub HistoryGraph_ShowsTheStudentsPercentPerAssessment()
        Start()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmHistoryGraph)
        Choose(f, f.cboCourse, CourseId)
        Choose(f, f.CboDivision, DivisionId)
        Choose(f, f.cboStudent, 9001)
        f.btnView.PerformClick()
        Dim dt = ReportRows(f.rvHistoryGraph)
        f.Close()
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("Unit Test 1", dt.Rows(0)("TrialName"))
        Assert.Equal(80.0, CDbl(dt.Rows(0)("MarkPer")))
    End Sub

    <Fact>
    Public Sub DivisionWiseGraph_ShowsTheDivisionsPercentInTheAssessment()
        Start()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmDivisionWisePerformanceGraph)
        Choose(f, f.cboCourse, CourseId)
        Choose(f, f.cboTerm, TermId)
        Choose(f, f.CboAssessType, TrialId)
        f.btnView.PerformClick()
        Dim dt = ReportRows(f.rvDivWisePerGrph)
        f.Close()
        Assert.Equal(1, dt.Rows.Count)
        ' (20 + 10) / (25 * 2 students) * 100
        Assert.Equal(60.0, CDbl(dt.Rows(0)("MarkPer")))
    End Sub
    ''' <summary>Picks each (combo, value) pair in turn as the user does, then clicks the View button.</summary>
    Private Shared Sub ChooseAndView(frm As Form, btnView As Button, ParamArray picks() As Object)
        For i As Integer = 0 To picks.Length - 1 Step 2
            Choose(frm, CType(picks(i), ComboBox), picks(i + 1))
        Next
        btnView.PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub AbsenteesReport_ListsTheAbsentStudentAndSubject()
        Start()
        Exec("UPDATE USATrialMarkEntryDet SET Attendance='A', Mark=NULL, MarkInPer=NULL WHERE AdmissionNo=?", 9002)
        Dim f = Open(New frmAbsenteesReport)
        f.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.cboDivision, DivisionId, f.cboAssessment, AssessmentId, f.cboTerm, TermId, f.cboTrial, TrialId)
        Dim dt = ReportRows(f.rvAbsenteesReport)
        f.Close()
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("Biju", dt.Rows(0)("Name"))
        Assert.Contains("TST", CStr(dt.Rows(0)("Subject")) & " " & "")
    End Sub
End Class
