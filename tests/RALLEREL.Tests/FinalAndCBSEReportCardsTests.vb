Imports Xunit

''' <summary>
''' The final, Welbetra and CBSE exact report cards, opened as their menu
''' handlers open them (mnuFinalReportCard, mnuFinalReportCardExactFormat; Welbetra has no caller and
''' is opened directly), behind the licence check with the USA* tables made by frmPatch. The cards
''' read the termly conversion (USACourseFinalOverAll/Term/Assessment), which CardClass inserts as
''' the test's own input; the picker and the Save As dialog are answered from a WinForms Timer. The
''' final card's eSS Online upload goes to the stand-in server.
''' </summary>
Public Class FinalAndCBSEReportCardsTests
    Implements IClassFixture(Of WebServerFixture), IDisposable

    ''' <summary>Answers the picker, the Save As dialog and the portal sign-in (ReportCardsWithMarksTests).</summary>
    Private dialogs As CardDialogs
    Private ReadOnly web As WebServerFixture

    Public Sub New(ByVal fixture As WebServerFixture)
        web = fixture
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If dialogs IsNot Nothing Then dialogs.Dispose()
    End Sub

    ''' <summary>The class (CardClass) with its termly conversion; the card's course, division and students chosen as the user does; Export pressed; the saved card read back.</summary>
    Private Function ExportCard(ByVal f As Form, ByVal cboCourse As ComboBox, ByVal cboDivision As ComboBox, ByVal btnSelStudents As Button, ByVal btnExport As Button, Optional ByVal cboTerm As ComboBox = Nothing) As List(Of String)
        ChooseClass(f, cboCourse, cboDivision, btnSelStudents, cboTerm)
        dialogs.SaveAs = IO.Path.Combine(RunFolder, f.Name & ".xlsx")
        btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Return CardClass.ReadBack(dialogs.SaveAs)
    End Function

    ''' <summary>The card's course, division (and term) and students chosen as the user does, the dialogs answered.</summary>
    Private Sub ChooseClass(ByVal f As Form, ByVal cboCourse As ComboBox, ByVal cboDivision As ComboBox, ByVal btnSelStudents As Button, Optional ByVal cboTerm As ComboBox = Nothing)
        dialogs = New CardDialogs
        CardClass.Choose(f, cboCourse, CardClass.CourseId)
        CardClass.Choose(f, cboDivision, CardClass.DivisionId)
        If cboTerm IsNot Nothing Then CardClass.Choose(f, cboTerm, gcnstTerm1Id)
        btnSelStudents.PerformClick()
    End Sub

    Private Shared Sub Start()
        StartBehindLicenceCheck()
        Call New frmPatch().runPatch()
        Messages.Clear()
    End Sub

    Private Shared Sub ExportWithoutCourseSaysSelectCourse(ByVal f As Form, ByVal btnExport As Button)
        f.Show()
        btnExport.PerformClick()
        Application.DoEvents()
        f.Close()
        Assert.Equal({"Select Course"}, Messages.ToArray())
    End Sub

    <Fact>
    Public Sub FinalReportCard_ExportWithoutCourse_SaysSelectCourse()
        Start()
        Dim f As New frmFinalReportCard
        ExportWithoutCourseSaysSelectCourse(f, f.btnExport)
    End Sub

    <Fact>
    Public Sub FinalReportCard_Export_SavesEachStudentsCardWithTheConvertedMarks()
        StartPatched()
        CardClass.Make(True)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmFinalReportCard)
        Dim card = ExportCard(f, f.cboCourse, f.cboDivision, f.btnSelStudents, f.btnExport)
        ' One card per student: the Term-1 mark and term total out of 80 of each subject, and its grade.
        Assert.Equal({"Anu", "Binu"}, card.Where(Function(c) c = "Anu" Or c = "Binu").ToArray())
        Assert.Equal({"Test Subject", "60", "60", "A", "Maths", "36", "36", "B"}, card.SkipWhile(Function(c) c <> "Test Subject").Take(8).ToArray())
        Assert.Contains("Attendance : 45/50  (90%)", card)
    End Sub

    <Fact>
    Public Sub FinalReportCard_ShowRank_WritesEachTermsRankOutOfThatTermsRankedStudents()
        StartPatched()
        CardClass.Make(True)
        ' Both students ranked in Term-1, only Anu in Term-2.
        For Each r In {New Object() {901, 1001, gcnstTerm1Id, 1}, New Object() {902, 1002, gcnstTerm1Id, 2}, New Object() {903, 1001, gcnstTerm2Id, 1}}
            Exec("INSERT INTO USATermRankList (RankListId, CourseId, PromotionSettingId, AdmissionNo, TermId, DivisionRank, CourseRank) VALUES (?,?,?,?,?,?,?)", r(0), CardClass.CourseId, 901, r(1), CInt(r(2)), r(3), r(3))
        Next
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmFinalReportCard)
        f.chkShowRank.Checked = True
        f.chkShowPercentileRank.Checked = False
        Dim card = ExportCard(f, f.cboCourse, f.cboDivision, f.btnSelStudents, f.btnExport)
        Assert.Equal({"Rank : 1/2", "Rank : 1/1", "Rank : 2/2"}, card.Where(Function(c) c.StartsWith("Rank : ")).ToArray())
    End Sub

    <Fact>
    Public Sub FinalReportCard_CourseNineTerm2ShowRank_WritesTheRankOutOfTheTerm2RankedStudents()
        StartPatched()
        CardClass.Make(True)
        Exec("UPDATE Courses SET ConfirmCourse=? WHERE CourseID=?", gcnstCourseNine, CardClass.CourseId)
        For Each id In {901, 902}
            Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", id + 10, id, CInt(gcnstTerm2Id), 110, 1, 80)
        Next
        ' The Term-2 conversion of each mark (final ids 900-903 of CardClass), as for Term-1.
        For Each m In {New Object() {900, 60, 75, 9011}, New Object() {901, 36, 45, 9012}, New Object() {902, 40, 50, 9011}, New Object() {903, 20, 25, 9012}}
            Exec("INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, TerminalMark, TerminalMaxMark, TerminalMarkInPer, TermMark, TermMaxMark, TermMarkInPer, TermGradeId, PromotionGradeId) VALUES (?,?,?,?,?,?,?,?,?,?,?)",
                 m(0) + 10, m(0), CInt(gcnstTerm2Id), m(1), 80, m(2), m(1), 80, m(2), m(3), m(3))
            Exec("INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, Mark, MaxMark, AssessmentGradeId) VALUES (?,?,?,?,?,?)", m(0) + 10, m(0) + 10, 4, m(1), 80, m(3))
        Next
        For Each r In {New Object() {901, 1001, gcnstTerm1Id, 1}, New Object() {902, 1002, gcnstTerm1Id, 2}, New Object() {903, 1001, gcnstTerm2Id, 1}}
            Exec("INSERT INTO USATermRankList (RankListId, CourseId, PromotionSettingId, AdmissionNo, TermId, DivisionRank, CourseRank) VALUES (?,?,?,?,?,?,?)", r(0), CardClass.CourseId, 901, r(1), CInt(r(2)), r(3), r(3))
        Next
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmFinalReportCard)
        f.chkShowRank.Checked = True
        f.chkShowPercentileRank.Checked = False
        ' Course IX shows the chosen term alone (SHOW_SINGLE_TERM_9_AND_10, set by the patch); Term-2 is chosen.
        dialogs = New CardDialogs
        CardClass.Choose(f, f.cboCourse, CardClass.CourseId)
        CardClass.Choose(f, f.cboDivision, CardClass.DivisionId)
        CardClass.Choose(f, f.cboTerm, gcnstTerm2Id)
        f.btnSelStudents.PerformClick()
        dialogs.SaveAs = IO.Path.Combine(RunFolder, f.Name & ".xlsx")
        f.btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim card = CardClass.ReadBack(dialogs.SaveAs)
        Assert.Equal({"Rank : 1/1"}, card.Where(Function(c) c.StartsWith("Rank : ")).ToArray())
    End Sub

    <Fact>
    Public Sub FinalReportCard_UploadToeSSOnline_PutsEachStudentsCardInTheBucketAndSendsTheList()
        StartPatched()
        CardClass.Make(True)
        web.PointParams()
        web.AddPortalAccount("1", "secret")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmFinalReportCard)
        ChooseClass(f, f.cboCourse, f.cboDivision, f.btnSelStudents)
        Dim cards = UploadToeSSOnline(web, dialogs, f, f.btnUploadToeSSOnline, "Final Report Card uploading completed")
        Assert.Contains(cards, Function(c) c.Contains("Name  :  Anu") AndAlso c.Contains("(Test Subject    60  60  A)"))
        Assert.Contains(cards, Function(c) c.Contains("Name  :  Binu") AndAlso c.Contains("(Test Subject    40  40  A)"))
    End Sub

    <Fact>
    Public Sub FinalReportCardWelbetra_Export_SavesEachStudentsCardWithTheConvertedMarks()
        StartPatched()
        CardClass.Make(True)
        Dim f = Open(New frmFinalReportCardWelbetra)
        Dim card = ExportCard(f, f.cboCourse, f.cboDivision, f.btnSelStudents, f.btnExport, f.cboTerm)
        ' The chosen term's mark and overall out of 80, its percentage and grade, for each student.
        Assert.Equal({"Anu", "Binu"}, card.Where(Function(c) c = "Anu" Or c = "Binu").ToArray())
        Assert.Equal({"Test Subject", "60", "60", "75", "A", "Maths", "36", "36", "45", "B"}, card.SkipWhile(Function(c) c <> "Test Subject").Take(10).ToArray())
    End Sub

    <Fact>
    Public Sub CBSEExactReportCard_Export_SavesEachStudentsCardWithTheConvertedMarks()
        StartPatched()
        CardClass.Make(True)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCBSEExactReportCard)
        Dim card = ExportCard(f, f.cboCourse, f.cboDivision, f.btnSelStudents, f.btnExport)
        Assert.Equal({"Anu", "Binu"}, card.Where(Function(c) c = "Anu" Or c = "Binu").ToArray())
        Assert.Equal({"Test Subject", "60", "60", "A", "Maths", "36", "36", "B"}, card.SkipWhile(Function(c) c <> "Test Subject").Take(8).ToArray())
    End Sub

    <Fact>
    Public Sub CBSEExactReportCard_CoScholasticUnticked_ClearsBestAndAverage()
        StartPatched()
        CardClass.Make(True)
        Exec("UPDATE Courses SET ConfirmCourse=? WHERE CourseID=?", gcnstCourseNine, CardClass.CourseId)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCBSEExactReportCard)
        CardClass.Choose(f, f.cboCourse, CardClass.CourseId)
        ' Course IX offers Best (ticked) and Average with the co-scholastic subjects; untick them.
        f.chkShowCo_Scholastic_Subjects.Checked = False
        f.chkShowCo_Scholastic_Subjects.Checked = True
        Assert.True(f.chkBest.Checked)
        f.chkShowCo_Scholastic_Subjects.Checked = False
        Dim ticked = {f.chkBest.Checked, f.chkAvg.Checked}
        f.Close()
        Assert.Equal({False, False}, ticked)
    End Sub

    <Fact>
    Public Sub FinalReportCardWelbetra_ExportWithoutCourse_SaysSelectCourse()
        Start()
        Dim f As New frmFinalReportCardWelbetra
        ExportWithoutCourseSaysSelectCourse(f, f.btnExport)
    End Sub

    <Fact>
    Public Sub CBSEExactReportCard_ExportWithoutCourse_SaysSelectCourse()
        Start()
        Dim f As New frmCBSEExactReportCard
        ExportWithoutCourseSaysSelectCourse(f, f.btnExport)
    End Sub
End Class
