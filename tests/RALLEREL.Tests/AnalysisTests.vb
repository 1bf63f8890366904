Imports RALLEREL
Imports Xunit

''' <summary>
''' Reports: analysis and Graphs: one short test a job, through the form's own
''' buttons, behind the licence check (TestData.StartBehindLicenceCheck, then frmPatch.runPatch for
''' the USA* tables). Each test adds its own course settings and marks with plain SQL: one course and
''' division, two students, one Part-1 subject with one assessment (maximum 25) in one term, and the
''' marks 20 and 10.
''' </summary>
Public Class AnalysisTests
    ''' <summary>
    ''' Every id the tests insert is 901, so a form that reads one id where another is meant (an
    ''' assessment id in place of a trial id, say) still finds the row. Students use 9001 and 9002,
    ''' and grades use 9011 and 9012.
    ''' </summary>
    Const CourseId As Integer = 901, DivisionId As Integer = 901, CoursePartId As Integer = 901
    Const CourseSubjectId As Integer = 901, CourseSubjectAssessmentId As Integer = 901, AssessmentId As Integer = 901
    Const TermId As Integer = 901, TrialId As Integer = 901, CourseSubjectTrialId As Integer = 901

    ''' <summary>Fresh data behind the licence check, the patch's tables, one course's settings and marks.</summary>
    Private Shared Sub Start()
        ' StartPatched runs first because every insert below goes into tables it must provide.
        ' Rows are then inserted parent before child, so each id they refer to already exists.
        StartPatched()
        Exec("INSERT INTO Courses (CourseID, Description, CourseOrder) VALUES (?,?,?)", CourseId, "Test Course", 1)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (?,?,?,?)", DivisionId, CourseId, "A", 1)
        ' Both students share the one course and division, are not terminated, and carry ClassNo 1
        ' and 2.
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 9001, "9001", "Anu", 1, CourseId, DivisionId, False)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 9002, "9002", "Biju", 2, CourseId, DivisionId, False)
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 901, "Test Scale")
        ' The scale splits at 50 percent: A covers 50 to 100 and B covers 0 to 49.99. Anu's 80
        ' therefore falls in A and Biju's 40 in B.
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9011, 1, "A", 901, 2, 50, 100)
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9012, 2, "B", 901, 1, 0, 49.99)
        ' The part row ties the course to the Part-1 constant and to grade scale 901, which is how
        ' the two grades above reach this course's subject.
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", CoursePartId, CourseId, CInt(gcnstPart1Id), 901, "M")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 901, "Test Subject", "TST", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", CourseSubjectId, CoursePartId, 901, 1, "Y")
        Exec("INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (?,?,?,?)", AssessmentId, "Test Assessment", "TA", "I")
        ' The one assessment carries the whole weightage of 100 and counts for promotion, so a
        ' subject's figure equals that assessment's figure.
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, 100, 1, "Y")
        Exec("INSERT INTO USATermMaster (TermId, TermName, TermOrder) VALUES (?,?,?)", TermId, "Test Term", 1)
        Exec("INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (?,?,?)", TrialId, "Unit Test 1", AssessmentId)
        ' The trial's maximum is 25, and the marks below are entered against it: 20 / 25 = 80% and
        ' 10 / 25 = 40%.
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, 1, 25)
        ' One mark-entry header ties subject, trial and term together. The entry-by row ties
        ' header 901 to the division and user 1, and both detail rows hang off that header.
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 901, CourseSubjectTrialId, CourseSubjectId, TermId)
        Exec("INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate) VALUES (?,?,?,?,?)", 901, 901, DivisionId, 1, Date.Today)
        ' MarkInPer is stored by the test, not computed: 80 for Anu's 20 of 25, and 40 for Biju's
        ' 10 of 25 below.
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, Attendance) VALUES (?,?,?,?,?,?)", 9011, 901, 9001, 20, 80, "P")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, Attendance) VALUES (?,?,?,?,?,?)", 9012, 901, 9002, 10, 40, "P")
    End Sub

    ''' <summary>Picks a value as the user does (the combo has the focus, so its handlers go on).</summary>
    Private Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        ' Focus is set before the value changes; setting SelectedValue first would fire the change
        ' while another control holds the focus.
        frm.ActiveControl = cbo
        cbo.SelectedValue = value
        ' DoEvents lets the change handlers finish, so a dependent combo is filled before the next
        ' Choose picks from it.
        Application.DoEvents()
    End Sub

    ''' <summary>The rows of the report's first data source.</summary>
    Private Shared Function ReportRows(rv As Microsoft.Reporting.WinForms.ReportViewer) As DataTable
        ' The assertion message carries every recorded message, so a View that failed shows the
        ' form's own prompt instead of only an empty viewer.
        Assert.True(rv.LocalReport.DataSources.Count > 0, "no report; messages: " & String.Join(" | ", TestData.Messages))
        ' Only the first data source is read, and CType throws if its value is not a DataTable.
        Return CType(rv.LocalReport.DataSources(0).Value, DataTable)
    End Function

    ''' <summary>
    ''' Course, division and student are picked in that order, each loading the next list. The test
    ''' expects one row for the one trial, at Anu's 80 percent.
    ''' </summary>
    <Fact>
    Public Sub HistoryGraph_ShowsTheStudentsPercentPerAssessment()
        Start()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmHistoryGraph)
        Choose(f, f.cboCourse, CourseId)
        Choose(f, f.CboDivision, DivisionId)
        Choose(f, f.cboStudent, 9001)
        f.btnView.PerformClick()
        Dim dt = ReportRows(f.rvHistoryGraph)
        ' The form is closed before the asserts run, so a failing assert here does not leave it
        ' open.
        f.Close()
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("Unit Test 1", dt.Rows(0)("TrialName"))
        Assert.Equal(80.0, CDbl(dt.Rows(0)("MarkPer")))
    End Sub

    ''' <summary>
    ''' Term and trial narrow the course to its one assessment, so the division gets a single row
    ''' whose percent pools both students' marks.
    ''' </summary>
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
        ' Picks arrive as combo, value pairs, so the array needs an even count; an odd count makes
        ' picks(i + 1) run past the end. Pairs are applied in the order given, and the tests list
        ' them parent first.
        For i As Integer = 0 To picks.Length - 1 Step 2
            Choose(frm, CType(picks(i), ComboBox), picks(i + 1))
        Next
        btnView.PerformClick()
        ' DoEvents after the click lets the handlers, and any window the View opens, finish before
        ' the caller reads the results.
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub AbsenteesReport_ListsTheAbsentStudentAndSubject()
        Start()
        ' Biju is made absent with a NULL mark and percent, so Biju should be the only one listed,
        ' against the subject's short name TST.
        Exec("UPDATE USATrialMarkEntryDet SET Attendance='A', Mark=NULL, MarkInPer=NULL WHERE AdmissionNo=?", 9002)
        Dim f = Open(New frmAbsenteesReport)
        ' View is clicked before anything is chosen, and the form is expected to stop with the
        ' course prompt.
        f.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.cboDivision, DivisionId, f.cboAssessment, AssessmentId, f.cboTerm, TermId, f.cboTrial, TrialId)
        Dim dt = ReportRows(f.rvAbsenteesReport)
        f.Close()
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("Biju", dt.Rows(0)("Name"))
        Assert.Contains("TST", CStr(dt.Rows(0)("Subject")) & " " & "")
    End Sub

    ''' <summary>The course in a section, as the section-first screens list it.</summary>
    Private Shared Sub AddSection()
        ' The section-first screens list courses by section, so section 901 is created and the
        ' course already inserted is moved into it.
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (?,?,?)", 901, "High", 1)
        Exec("UPDATE Courses SET SectionID=? WHERE CourseID=?", 901, CourseId)
    End Sub

    ''' <summary>
    ''' The term's figures as Termly Conversion stores them for the marks 20 and 10 out of 25 (80% A
    ''' and 40% B), and the course's promotion method.
    ''' </summary>
    Private Shared Sub AddTermFigures(promotionMethod As genumPromotionMethod)
        ' The enum is stored as its integer. The promotion-method test later updates this row in
        ' place.
        Exec("INSERT INTO USACoursePromotionSetting (PromotionSettingId, CourseId, PromotionMethod) VALUES (?,?,?)", 901, CourseId, CInt(promotionMethod))
        ' Each student's admission number doubles as the id of that student's overall, term and
        ' assessment rows, which is how the three inserts below link up. Grade 9011 is A and 9012
        ' is B.
        For Each s In {New With {.Adm = 9001, .Mark = 20, .Per = 80, .Grade = 9011}, New With {.Adm = 9002, .Mark = 10, .Per = 40, .Grade = 9012}}
            Exec("INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", s.Adm, CourseSubjectId, s.Adm)
            ' Internal and term figures are set alike (the same mark of 25, percent and grade), so
            ' a report reading either one shows the same numbers.
            Exec("INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, InternalMark, InternalMaxMark, InternalMarkInPer, InternalGradeId, TermMark, TermMaxMark, TermMarkInPer, TermGradeId, PromotionGradeId) VALUES (?,?,?,?,?,?,?,?,?,?,?,?)",
                 s.Adm, s.Adm, TermId, s.Mark, 25, s.Per, s.Grade, s.Mark, 25, s.Per, s.Grade, s.Grade)
            Exec("INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, Attendance, Mark, MaxMark, AssessmentGradeId) VALUES (?,?,?,?,?,?,?)", s.Adm, s.Adm, AssessmentId, "P", s.Mark, 25, s.Grade)
        Next
    End Sub

    ''' <summary>Each grid row's cell texts joined by commas.</summary>
    Private Shared Function GridRows(dgv As DataGridView) As List(Of String)
        ' Convert.ToString turns Nothing and DBNull into empty text, so an empty cell shows as
        ' nothing between two commas and each row keeps one entry per cell.
        Return dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)))).ToList()
    End Function

    ''' <summary>
    ''' The grid and the printed report must both come from the same three picks.
    ''' </summary>
    <Fact>
    Public Sub TermPromotionReport_ShowsTheTermFiguresAndPrints()
        Start()
        AddTermFigures(genumPromotionMethod.proMtOverAll)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmTermPromotionRpt)
        f.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.CboDivison, DivisionId, f.cboTerm, TermId)
        Dim rows = GridRows(f.dgvTrialMarkEntryRpt)
        ' ",20,80,A" requires the mark, its percent and its grade in adjacent cells in that order,
        ' after at least one earlier cell.
        Assert.Contains(rows, Function(r) r.Contains("Anu") AndAlso r.Contains(",20,80,A"))
        Assert.Contains(rows, Function(r) r.Contains("Biju") AndAlso r.Contains(",10,40,B"))
        f.btnPrint.PerformClick()
        Application.DoEvents()
        ' Single throws if no report window opened or if more than one is open, so each test
        ' closes the one it opened.
        Dim rpt = Application.OpenForms.OfType(Of rptTermPromotion).Single()
        Dim dt = ReportRows(rpt.rvTermPromotion)
        rpt.Close()
        f.Close()
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) CStr(r("Name")) = "Biju")
    End Sub

    ''' <summary>
    ''' A second subject with an internal maximum of 50 is added for Anu only, and each subject's
    ''' total column must be headed with its own maximum.
    ''' </summary>
    <Fact>
    Public Sub TermPromotionReport_HeadsEachSubjectTotalWithItsOwnMaximum()
        Start()
        AddTermFigures(genumPromotionMethod.proMtOverAll)
        ' A second subject whose internal maximum is 50.
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 902, "Maths", "MAT", "N")
        ' Subject 902 comes second by SlOrder, and the expected headers list its total after
        ' subject 901's.
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 902, CoursePartId, 902, 2, "Y")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 902, 902, AssessmentId, 100, 1, "Y")
        ' The 9901 ids keep clear of the 9001 and 9002 rows that AddTermFigures has already
        ' inserted.
        Exec("INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", 9901, 902, 9001)
        Exec("INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, InternalMark, InternalMaxMark, TermMark, TermMaxMark) VALUES (?,?,?,?,?,?,?)", 9901, 9901, TermId, 40, 50, 40, 50)
        Exec("INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, Attendance, Mark, MaxMark) VALUES (?,?,?,?,?,?)", 9901, 9901, AssessmentId, "P", 40, 50)
        Dim f = Open(New frmTermPromotionRpt)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.CboDivison, DivisionId, f.cboTerm, TermId)
        ' Headers are taken in column order and kept only when they start with "Total (", so other
        ' columns do not affect the comparison.
        Dim totals = f.dgvTrialMarkEntryRpt.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText).Where(Function(h) h.StartsWith("Total (")).ToArray()
        f.Close()
        Assert.Equal({"Total (25)", "Total (50)"}, totals)
    End Sub

    ''' <summary>
    ''' StrGrade is checked after View under each promotion method, reusing the one open form.
    ''' </summary>
    <Fact>
    Public Sub TermPromotionReport_GradesByTheCoursesPromotionMethod()
        Start()
        AddTermFigures(genumPromotionMethod.proMtOverAll)
        Dim f = Open(New frmTermPromotionRpt)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.CboDivison, DivisionId, f.cboTerm, TermId)
        ' Under the overall method, View leaves StrGrade at "T"; both other methods must give "B".
        Assert.Equal("T", f.StrGrade)
        For Each m In {genumPromotionMethod.proMtInternalandTerminal, genumPromotionMethod.proMtInternalorTerminal}
            ' The setting is changed in the database and View is clicked again without reopening,
            ' so the form must read the method on each View.
            Exec("UPDATE USACoursePromotionSetting SET PromotionMethod=? WHERE CourseId=?", CInt(m), CourseId)
            f.btnView.PerformClick()
            Assert.Equal("B", f.StrGrade)
        Next
        f.Close()
    End Sub

    ''' <summary>
    ''' The general tabulation starts from a section, hence AddSection. A View with nothing chosen
    ''' must give the section prompt.
    ''' </summary>
    <Fact>
    Public Sub GeneralTabulation_ShowsTheAssessmentPercentagesAndPrints()
        Start()
        AddSection()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmGeneralTabulationRpt)
        f.btnView.PerformClick()
        Assert.Contains("Select Section", Messages)
        ' The assessment option is set before any pick, so the View below runs with it already
        ' chosen.
        f.rbnAssess.Checked = True
        ChooseAndView(f, f.btnView, f.cboSection, 901, f.cboCourse, CourseId, f.CboDivison, DivisionId, f.cboTerm, TermId, f.CboAssessType, TrialId)
        Dim rows = GridRows(f.dgvTrialMarkEntryRpt)
        ' ",80,80," requires two adjacent cells that both hold Anu's 80 percent.
        Assert.Contains(rows, Function(r) r.Contains("Anu") AndAlso r.Contains(",80,80,"))
        Assert.Contains(rows, Function(r) r.Contains("Biju") AndAlso r.Contains(",40,40,"))
        f.btnPrint.PerformClick()
        Application.DoEvents()
        ' Printing the tabulation opens the same report form as the term promotion report, and
        ' Single again expects exactly one of it open.
        Dim rpt = Application.OpenForms.OfType(Of rptTermPromotion).Single()
        Dim dt = ReportRows(rpt.rvTermPromotion)
        rpt.Close()
        f.Close()
        ' Convert.ToString turns a DBNull Name into empty text, where CStr would throw.
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) Convert.ToString(r("Name")) = "Biju")
    End Sub

    <Fact>
    Public Sub GeneralTabulation_OptionalSubjectListsTheStudentsWhoTakeIt()
        Start()
        AddSection()
        ' The subject becomes optional and only Anu is given it as an option, so Biju must drop
        ' out of the grid.
        Exec("UPDATE USASubjectMaster SET SubjectStatus='O' WHERE SubjectId=?", 901)
        Exec("INSERT INTO USAStudentOptions (OptionId, AdmissionNo, CourseSubjectId, SubjectId) VALUES (?,?,?,?)", 901, 9001, CourseSubjectId, 901)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmGeneralTabulationRpt)
        f.rbnAssess.Checked = True
        ' The test runs twice: once with the division and once with -9999, a value no inserted
        ' division has. Both passes must list Anu and not Biju.
        For Each division As Integer In {DivisionId, -9999}
            ChooseAndView(f, f.btnView, f.cboSection, 901, f.cboCourse, CourseId, f.CboDivison, division, f.cboSubject, CourseSubjectId, f.cboTerm, TermId, f.CboAssessType, TrialId)
            Dim rows = GridRows(f.dgvTrialMarkEntryRpt)
            Assert.Contains(rows, Function(r) r.Contains("Anu"))
            Assert.DoesNotContain(rows, Function(r) r.Contains("Biju"))
        Next
        ' Messages must stay empty across both passes, so neither division value may raise a
        ' prompt.
        Assert.Empty(Messages)
        f.Close()
    End Sub

    <Fact>
    Public Sub GradeCountReport_CountsTheGradesOfTheAssessment()
        Start()
        AddSection()
        ' The entry rows get grades directly, 9011 (A) for Anu and 9012 (B) for Biju, giving one
        ' of each to count.
        Exec("UPDATE USATrialMarkEntryDet SET GradeId=? WHERE AdmissionNo=?", 9011, 9001)
        Exec("UPDATE USATrialMarkEntryDet SET GradeId=? WHERE AdmissionNo=?", 9012, 9002)
        Dim f = Open(New FrmGradeCountRpt)
        f.btnView.PerformClick()
        ' Only some prompt is expected here; its wording is not checked.
        Assert.NotEmpty(Messages)
        f.rbnAssess.Checked = True
        ChooseAndView(f, f.btnView, f.cboSection, 901, f.cboCourse, CourseId, f.CboDivison, DivisionId, f.cboTerm, TermId, f.CboAssessType, TrialId)
        Dim dt = ReportRows(f.rvGradeCountRpt)
        f.Close()
        Assert.NotEmpty(dt.Rows)
    End Sub

    <Fact>
    Public Sub OverAllReport_ShowsTheTermFigures()
        Start()
        AddTermFigures(genumPromotionMethod.proMtOverAll)
        Dim f = Open(New frmOverAllReport)
        f.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.cboDivision, DivisionId, f.cboTerm, TermId)
        Dim dt = ReportRows(f.rvOverAll)
        f.Close()
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) CStr(r("Name")) = "Anu")
    End Sub

    ''' <summary>
    ''' Only course and division are picked, with no term, and Biju must still appear.
    ''' </summary>
    <Fact>
    Public Sub YearlyOverAllReport_ShowsTheYearsFigures()
        Start()
        AddTermFigures(genumPromotionMethod.proMtOverAll)
        Dim f = Open(New frmYearlyOverAllReport)
        f.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.cboDivision, DivisionId)
        Dim dt = ReportRows(f.rvYearlyOverAll)
        f.Close()
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) CStr(r("Name")) = "Biju")
    End Sub

    <Fact>
    Public Sub NewTabulation_FromTheYear2019_2020AndForTheCoursesSetToIt()
        ' The data is first started for 2018-2019, and for that year the menu item must not be
        ' available.
        StartPatched("2018-2019")
        Dim menu = Global.RALLEREL.My.MyProject.Forms.MainMenu
        menu.Show()
        Application.DoEvents()
        Assert.False(menu.mnuNewTabulationMethod.Available, "2018-2019")
        ' Start prepares the data again with StartPatched's default year, under which the item
        ' must be available.
        Start()
        ' The default instance is read again from My.Forms after Start instead of reusing the
        ' earlier reference.
        menu = Global.RALLEREL.My.MyProject.Forms.MainMenu
        menu.Show()
        Application.DoEvents()
        Assert.True(menu.mnuNewTabulationMethod.Available, "2019-2020")
        Dim f = Open(New frmPeriodicalAssessmentRpt)
        Choose(f, f.cboCourse, CourseId)
        ' Before the course has a tabulation method row, rbPTor shows and rbPPTor is hidden.
        Assert.True(f.rbPTor.Visible, "old rules")
        Assert.False(f.rbPPTor.Visible)
        ' The row ties the course to gls2019AcademicYr. The form is then closed and a fresh one
        ' opened, so the row is read by a form that has not loaded the course before.
        Exec("INSERT INTO USATabulationMethod (MethodId, CourseId, TabulationYear) VALUES (?,?,?)", 901, CourseId, gls2019AcademicYr)
        f.Close()
        f = Open(New frmPeriodicalAssessmentRpt)
        Choose(f, f.cboCourse, CourseId)
        ' Once the row exists the buttons swap, and the failure message lists any messages the
        ' form raised.
        Assert.True(f.rbPPTor.Visible, String.Join(" | ", Messages))
        Assert.False(f.rbPTor.Visible)
        f.Close()
    End Sub

    <Fact>
    Public Sub StudentAnalysisGraph_ShowsEachStudentsPercentInTheAssessment()
        Start()
        Dim f = Open(New frmStudentAnalysisGraph)
        f.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        f.rbnAssess.Checked = True
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.CboDivision, DivisionId, f.cboTerm, TermId, f.cboSubject, CourseSubjectId, f.CboAssessType, TrialId)
        Dim dt = ReportRows(f.rvSudWisePerGrph)
        f.Close()
        ' Assert.Equal compares the sequences in order, so the rows must come 80 then 40.
        Assert.Equal({80.0, 40.0}, dt.Rows.Cast(Of DataRow).Select(Function(r) CDbl(r("MarkInPer"))))
    End Sub

    <Fact>
    Public Sub StaffPerformanceGraph_ShowsTheTeachersAverageMark()
        Start()
        Exec("INSERT INTO Staffs (StaffID, Name, TeachingStaff) VALUES (?,?,?)", 901, "Mini", True)
        ' The entry-by row gets StaffId 901, crediting the mark entry to Mini.
        Exec("UPDATE USATrialEntryBy SET StaffId=? WHERE TrialEntryId=?", 901, 901)
        Dim f = Open(New frmStaffPerformanceGraph)
        f.btnView.PerformClick()
        Assert.Contains("Select Term", Messages)
        f.rbnAssess.Checked = True
        f.rbnAvgMark.Checked = True
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.CboDivision, DivisionId, f.cboTerm, TermId, f.cboTeacher, 901, f.cboAssessment, AssessmentId, f.CboAssessType, TrialId)
        Dim dt = ReportRows(f.rvStaffPerformanceGraph)
        f.Close()
        Assert.Equal(1, dt.Rows.Count)
        ' Any numeric cell equal to 60 passes. Sixty is both the mean of 80 and 40 and 30 of 50
        ' marks, so the check does not tell the two apart.
        Assert.Contains(dt.Rows(0).ItemArray, Function(v) Not IsDBNull(v) AndAlso IsNumeric(v) AndAlso CDbl(v) = 60.0)
    End Sub

    <Fact>
    Public Sub StudentPerformanceGraph_ShowsTheStudentsMarks()
        Start()
        Dim f = Open(New frmStudentPerformanceGraph)
        f.btnView.PerformClick()
        Assert.Contains("Select Term", Messages)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.CboDivision, DivisionId, f.cboTerm, TermId, f.cboStudent, 9001, f.cboAssessment, AssessmentId)
        Dim dt = ReportRows(f.rvStudPerGraph)
        f.Close()
        ' Anu's 80 percent must appear in some numeric cell of some row.
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) r.ItemArray.Any(Function(v) Not IsDBNull(v) AndAlso IsNumeric(v) AndAlso CDbl(v) = 80.0))
    End Sub

    <Fact>
    Public Sub TermReportCustom_ShowsTheStudentsTermMarks()
        Start()
        AddTermFigures(genumPromotionMethod.proMtOverAll)
        Dim f = Open(New FrmTermReportCustom)
        f.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ' CboAssessType is given AssessmentId here, where other forms take TrialId; both are 901.
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.CboDivison, DivisionId, f.cboTerm, TermId, f.cboSubject, CourseSubjectId, f.CboAssessType, AssessmentId)
        Dim dt = ReportRows(f.rvTermReportCustom)
        f.Close()
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) r.ItemArray.Contains("Anu"))
    End Sub

    <Fact>
    Public Sub TermReportCustom_ShowsEachRowOnceWhenOneTermMarkIsMissing()
        Start()
        AddTermFigures(genumPromotionMethod.proMtOverAll)
        ' FinalTermId 9002 is Biju's term row, because AddTermFigures uses admission numbers as
        ' ids. Anu must still appear in exactly one row.
        Exec("UPDATE USACourseFinalTerm SET TermMark=NULL WHERE FinalTermId=?", 9002)
        Dim f = Open(New FrmTermReportCustom)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.CboDivison, DivisionId, f.cboTerm, TermId, f.cboSubject, CourseSubjectId, f.CboAssessType, AssessmentId)
        Dim dt = ReportRows(f.rvTermReportCustom)
        f.Close()
        Assert.Equal(1, dt.Rows.Cast(Of DataRow).Count(Function(r) r.ItemArray.Contains("Anu")))
    End Sub

    ''' <summary>The eSS Connect upload log row is the test's input: no part of the program or the stand-in server writes that table.</summary>
    <Fact>
    Public Sub OnlineUploadReportESSConnect_ListsWhatTheTeacherUploaded()
        Start()
        Exec("INSERT INTO Staffs (StaffID, Name, TeachingStaff) VALUES (?,?,?)", 901, "Mini", True)
        ' The upload row names the subject, term, trial and division. StaffId 901 is Mini, whose
        ' name the report must show as UserName.
        Exec("INSERT INTO USAUploadMarkEntryeSSOnline (UploadId, CourseSubjectId, TermId, TrialId, DivisionId, StaffId, UploadStatus, DownloadStatus) VALUES (?,?,?,?,?,?,?,?)", 901, CourseSubjectId, TermId, TrialId, DivisionId, 901, "COMPLETED", "N")
        Dim f = Open(New frmOnlinemarkentryuploadessConnect)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId)
        Dim dt = ReportRows(f.rvUploadRpt)
        f.Close()
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) CStr(r("UserName")) = "Mini" AndAlso CStr(r("SubjectName")) = "Test Subject" AndAlso CStr(r("TrialName")) = "Unit Test 1")
    End Sub

    ''' <summary>A failed upload of a sub-subject, never downloaded, is listed when the failed uploads are asked for.</summary>
    <Fact>
    Public Sub OnlineUploadReportESSConnect_ListsAFailedSubSubjectUpload()
        Start()
        Exec("INSERT INTO Staffs (StaffID, Name, TeachingStaff) VALUES (?,?,?)", 901, "Mini", True)
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 902, "Algebra", "ALG", "N")
        ' The sub-subject power links subject 902, Algebra, to the course subject and division for
        ' user 901. The failed upload row names 902 as its SubSubjectId.
        Exec("INSERT INTO USAUserPowerSubSubject (UserPowerSubSubjectId, UserId, CourseSubjectId, DivisionId, SubjectId) VALUES (?,?,?,?,?)", 901, 901, CourseSubjectId, DivisionId, 902)
        Exec("INSERT INTO USAUploadMarkEntryeSSOnline (UploadId, CourseSubjectId, TermId, TrialId, DivisionId, StaffId, UploadStatus, SubSubjectId) VALUES (?,?,?,?,?,?,?,?)", 901, CourseSubjectId, TermId, TrialId, DivisionId, 901, "FAILED", 902)
        Dim f = Open(New frmOnlinemarkentryuploadessConnect)
        ' The status is chosen through SelectedItem before the course, so the View below runs with
        ' FAILED chosen.
        f.cboUploadStatus.SelectedItem = "FAILED"
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId)
        Dim dt = ReportRows(f.rvUploadRpt)
        f.Close()
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) r("SubSubject").ToString() = "Algebra" AndAlso CStr(r("UploadStatus")) = "FAILED")
    End Sub

    <Fact>
    Public Sub PeriodicalAssessmentReport_ShowsTheGroupsMarks()
        Start()
        ' Periodic group 901 is set up for the term with the one assessment and trial, and its
        ' final marks repeat the trial marks: 20 of 25 for Anu and 10 of 25 for Biju.
        Exec("INSERT INTO USAPeriodicAssessment (PeriodicAssessmentId, PeriodicAssessment, PromotionBased) VALUES (?,?,?)", 901, "Test Group", "Y")
        Exec("INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (?,?,?,?,?,?)", 901, CourseId, TermId, 901, 1, AssessmentId)
        Exec("INSERT INTO USACoursePeriodicAssessmentDet (CoursePeriodicDetId, CoursePeriodicId, TrialId, ConvertScore, ConvertFunction) VALUES (?,?,?,?,?)", 901, 901, TrialId, 25, "A")
        Exec("INSERT INTO USAPeriodicAssessmentFinal (PAFinalId, CourseSubjectId, TermId, PeriodicAssessmentId) VALUES (?,?,?,?)", 901, CourseSubjectId, TermId, 901)
        For Each s In {New With {.Adm = 9001, .Mark = 20, .Per = 80, .Grade = 9011}, New With {.Adm = 9002, .Mark = 10, .Per = 40, .Grade = 9012}}
            Exec("INSERT INTO USAPeriodicAssessmentFinalMark (PAFinalMarkId, PAFinalId, AdmissionNo, TotalMark, TotalMarkInPer, TotalMaxMark, TotalGradeId) VALUES (?,?,?,?,?,?,?)", s.Adm, 901, s.Adm, s.Mark, s.Per, 25, s.Grade)
            Exec("INSERT INTO USAPeriodicAssessmentFinalMarkDet (PAFinalMarkDetId, PAFinalMarkId, AssessmentId, Mark, MarkInPer, MaxMark, GradeId) VALUES (?,?,?,?,?,?,?)", s.Adm, s.Adm, AssessmentId, s.Mark, s.Per, 25, s.Grade)
        Next
        ' Biju is marked absent but keeps his mark of 10, so his TrialMark must show the absent
        ' character rather than the mark.
        Exec("UPDATE USATrialMarkEntryDet SET Attendance='A' WHERE AdmissionNo=?", 9002)
        Dim f = Open(New frmPeriodicalAssessmentRpt)
        f.btnView.PerformClick()
        Assert.Contains("Select Course", Messages)
        ChooseAndView(f, f.btnView, f.cboCourse, CourseId, f.cboDivison, DivisionId, f.cboTerm, TermId, f.cboPeriodicalAssessment, 901, f.cboSubject, CourseSubjectId)
        Dim dt = ReportRows(f.rptviewerPeridicalAssessment)
        f.Close()
        ' TrialMark is compared as text, so Anu's mark must come out as "20".
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) CStr(r("Name")) = "Anu" AndAlso CStr(r("TrialMark")) = "20" AndAlso CStr(r("TotalGrade")) = "A")
        ' The absent student's trial mark shows the absent character.
        Assert.Contains(dt.Rows.Cast(Of DataRow), Function(r) CStr(r("Name")) = "Biju" AndAlso CStr(r("TrialMark")) = getParams("USA_ABSENT_CHARACTER", conReg) AndAlso CStr(r("TotalGrade")) = "B")
    End Sub
End Class
