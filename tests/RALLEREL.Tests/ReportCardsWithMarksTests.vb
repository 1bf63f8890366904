Imports System.IO
Imports RALLEREL
Imports Xunit

''' <summary>
''' Input and answers the report card tests share (ReportCardsWithMarksTests, TrialReportCardWithoutMarksTests): course VI,
''' division VI A, two students, Term-1 trial PT1, marks as mark entry saves them; the pickers
''' (frmSelectPanel1) answered by ticking every row, the save dialog with a file of the run folder and
''' the portal sign-in with the password given.
''' </summary>
Friend Class CardDialogs
    Implements IDisposable

    Private WithEvents dialogTimer As New Timer With {.Interval = 100}
    ''' <summary>The file the save dialog answers with.</summary>
    Public SaveAs As String
    ''' <summary>The text of the picker rows ticked; every row when Nothing.</summary>
    Public Tick As String
    ''' <summary>The password the portal sign-in (frmUserLogin) is answered with, once.</summary>
    Public SignIn As String
    Private login As frmUserLogin

    Public Sub New()
        dialogTimer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        dialogTimer.Dispose()
        ' The sign-in answered is let go with its 10-hour timer, as the web tests do.
        If login IsNot Nothing Then stopTimer() : login.Dispose()
    End Sub

    Private Sub dialogTimer_Tick(sender As Object, e As EventArgs) Handles dialogTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim p = TryCast(f, frmSelectPanel1)
            If p IsNot Nothing AndAlso p.Visible Then
                If Tick Is Nothing Then p.chkSelectAll.Checked = True
                For Each r As DataGridViewRow In p.dgdSelect.Rows
                    If Tick IsNot Nothing AndAlso r.Cells.Cast(Of DataGridViewCell).Any(Function(c) CStr(c.FormattedValue) = Tick) Then r.Cells("colCheck").Value = True
                Next
                p.btnOK.PerformClick()
            ElseIf f.GetType().Name = "DialogForm" AndAlso f.Visible Then
                ' The save dialog: the file name typed into its name box, then its Save button.
                f.Controls.OfType(Of ComboBox)().First(Function(c) c.TabIndex = 1).Text = SaveAs
                CType(f.AcceptButton, Button).PerformClick()
            ElseIf TypeOf f Is frmUserLogin AndAlso f.Visible AndAlso SignIn IsNot Nothing Then
                login = CType(f, frmUserLogin)
                login.txtPassword.Text = SignIn
                SignIn = Nothing
                login.btnLogin.PerformClick()
            End If
        Next
    End Sub
End Class

Friend Module CourseSixClass
    ''' <summary>
    ''' Course VI (course settings from the patch's predefined rows) with division VI A, two
    ''' students with their register rows and overall promotion. Among the patch's assessments of
    ''' the course, Term-1 PT1 (max 50) is course subject trial 101 for English, 131 for Mathematics.
    ''' </summary>
    Friend Function MakeClass() As CardDialogs
        TestData.StartBehindLicenceCheck()
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (1, 'Middle', 1)")
        Exec("INSERT INTO Courses (CourseID, Description, ConfirmCourse, CourseOrder, SectionID) VALUES (6, 'VI', ?, 6, 1)", gcnstCourseSix)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder, ClassTeacher) VALUES (61, 6, 'VI A', 1, 'Asha')")
        Exec("INSERT INTO Relations (RelationID, Description) VALUES (1, 'Father')")
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, Gender, GName, GRelationID) VALUES (1001, 'A1001', 'Anu', 1, 6, 61, 'F', 'Babu', 1)")
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, Gender, GName, GRelationID) VALUES (1002, 'A1002', 'Binu', 2, 6, 61, 'M', 'Chacko', 1)")
        For Each admNo In {1001, 1002}
            Dim cmd = conReg.CreateCommand()
            cmd.CommandText = "INSERT INTO StudentRegister (AdmissionNo, MotherName, FatherName, DOB) VALUES (" & admNo & ", 'Mary', 'Babu', '2008-06-01 00:00:00')"
            cmd.ExecuteNonQuery()
        Next
        Global.RALLEREL.My.MyProject.Forms.frmPatch.runPatch()
        Exec("INSERT INTO USACoursePromotionSetting (PromotionSettingId, CourseId, PromotionMethod) VALUES (1, 6, ?)", CInt(genumPromotionMethod.proMtOverAll))
        ' PT1 (trial 105 of the Periodical Test) in Term-1 for English (course subject 101) and Mathematics (104).
        Messages.Clear()
        Return New CardDialogs
    End Function

    ''' <summary>Marks of one trial of one subject for division VI A, as mark entry saves them (mark, per cent, grade of the 8-point scale).</summary>
    Friend Sub EnterMarks(ByVal entryId As Integer, ByVal courseSubjectTrialId As Integer, ByVal courseSubjectId As Integer, ByVal ParamArray marks() As Decimal)
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?, ?, ?, 1)", entryId, courseSubjectTrialId, courseSubjectId)
        Exec("INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate) VALUES (?, ?, 61, 1, '2019-09-01 00:00:00')", entryId, entryId)
        For i As Integer = 0 To marks.Length - 1
            Dim per As Decimal = marks(i) * 2
            Dim gradeId = Exec("SELECT GradeId FROM USAGradeMaster WHERE GradeTypeId=3 AND MinPercentage<=? AND MaxPercentage>=?", per, per)
            Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?, ?, ?, ?, ?, ?, 'P')",
                 entryId * 10 + i, entryId, 1001 + i, marks(i), per, gradeId)
        Next
    End Sub

    ''' <summary>Chooses the list entry of the given id as the user does (the box active, so its handler runs).</summary>
    Friend Sub PickValue(ByVal cbo As ComboBox, ByVal id As Long)
        cbo.Select()
        For i As Integer = 0 To cbo.Items.Count - 1
            If TypeOf cbo.Items(i) Is DataRowView AndAlso CLng(CType(cbo.Items(i), DataRowView)(0)) = id Then
                cbo.SelectedIndex = i
                Exit Sub
            End If
        Next
        Throw New Xunit.Sdk.XunitException(cbo.Name & " lists no " & id)
    End Sub

    ''' <summary>
    ''' The report cards the portal's last batch lists (stubs/WebServer keeps the list it was sent),
    ''' read from the bucket, after checking the batch is the school's report card list of the year.
    ''' </summary>
    Friend Function SentCards(ByVal web As WebServerFixture) As String()
        Dim batch = File.ReadAllLines(Path.Combine(web.Store, "portal", "batches.txt")).Last().Split(CChar(vbTab))
        Assert.Equal({"1", "1", gAcademicYearDesc, "RALLEREL_REPORT_CARDS"}, batch.Skip(1).Take(4))
        Dim list = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Path.Combine(web.Store, "portal", "1", batch(0) & "_" & batch(5))))
        Dim bucket As String = Path.Combine(web.Store, "s3", "uasreportcards", "1", gAcademicYearDesc)
        Return list("ReportCards").Select(Function(c) File.ReadAllText(Path.Combine(bucket, CStr(c)))).ToArray()
    End Function

    ''' <summary>
    ''' Presses the card's eSS Online upload with the portal sign-in answered, closes the card, checks
    ''' the card's own success message alone, and returns the two cards the portal's batch lists.
    ''' </summary>
    Friend Function UploadToeSSOnline(ByVal web As WebServerFixture, ByVal dialogs As CardDialogs, ByVal card As Form, ByVal upload As Button, ByVal done As String) As String()
        dialogs.SignIn = "secret"
        upload.PerformClick()
        card.Close()
        Assert.Equal({done}, Messages.ToArray())
        Dim cards = SentCards(web)
        Assert.Equal(2, cards.Length)
        Return cards
    End Function

    ''' <summary>The text of every filled cell of the saved workbook's sheets, one "address=value" each.</summary>
    Friend Function SavedCells(ByVal file As String) As List(Of String)
        Dim cells As New List(Of String)
        Dim app As New Microsoft.Office.Interop.Excel.Application
        Dim wb = app.Workbooks.Open(file)
        For Each sh As Microsoft.Office.Interop.Excel.Worksheet In wb.Worksheets
            Dim used = sh.UsedRange
            For r As Integer = 1 To used.Rows.Count
                For c As Integer = 1 To used.Columns.Count
                    Dim v = used.Cells(r, c).Value
                    If v IsNot Nothing AndAlso CStr(v) <> "" Then cells.Add(CStr(v))
                Next
            Next
        Next
        wb.Close()
        Return cells
    End Function

End Module

''' <summary>
''' The trial, periodical assessment, co-scholastic and term
''' report cards built from entered marks and saved through the Excel stand-in, read back with its
''' Workbooks.Open; the trial card's student-wise PDFs, and the trial and term cards' eSS Online
''' uploads to the stand-in server.
''' </summary>
Public Class ReportCardsWithMarksTests
    Implements IClassFixture(Of WebServerFixture), IDisposable

    Private dialogs As CardDialogs
    Private ReadOnly web As WebServerFixture

    Public Sub New(ByVal fixture As WebServerFixture)
        web = fixture
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If dialogs IsNot Nothing Then dialogs.Dispose()
    End Sub

    ''' <summary>The trial report card of PT1 (English and Mathematics entered) opened as mnuAssessmentReportCard does, class and students chosen.</summary>
    Private Function OpenTrialCard() As frmTrialReportCard
        EnterMarks(1, 101, 101, 40, 30)
        EnterMarks(2, 131, 104, 45, 35)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmTrialReportCard)
        PickValue(f.cboCourse, 6)
        PickValue(f.cboDivision, 61)
        PickValue(f.cboTerm, 1)
        dialogs.Tick = "PT1"
        f.btnSelAssessment.PerformClick()
        dialogs.Tick = Nothing
        f.btnSelStudents.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub TrialReportCard_Export_SavesEachStudentsMarksAndTotal()
        dialogs = MakeClass()
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "trial.xlsx")
        Dim f = OpenTrialCard()
        f.btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim cells As String = String.Join("|", SavedCells(dialogs.SaveAs))
        Assert.Contains("Anu|Social Science|50|Adm.No.|:|A1001", cells)
        ' Each subject's max, mark, per cent and grade (8-point scale), then the total over the six
        ' subjects of the course (PT1 of 50 each; only English and Mathematics entered).
        Assert.Contains("English|50|40|80|B1|Language 2|50|Language 3|50|Mathematics|50|45|90|A2|", cells)
        Assert.Contains("A1001|TOTAL|300|85|28|E|", cells)
        Assert.Contains("English|50|30|60|C1|Language 2|50|Language 3|50|Mathematics|50|35|70|B2|", cells)
        Assert.Contains("A1002|TOTAL|300|65|22|E|", cells)
    End Sub

    <Fact>
    Public Sub TrialReportCard_ExportMarksOnly_LeavesAMarklessEntryBlank()
        dialogs = MakeClass()
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "trial.xlsx")
        Dim f = OpenTrialCard()
        ' Binu present in Mathematics with a grade and no mark, as grade entry saves it.
        Exec("UPDATE USATrialMarkEntryDet SET Mark = NULL WHERE TrialEntryDetId = 21")
        f.chkShowMarkOnly.Checked = True
        f.btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim cells As String = String.Join("|", SavedCells(dialogs.SaveAs))
        Assert.Contains("English|50|30|Language 2|50|Language 3|50|Mathematics|50|Science|", cells)
        Assert.Contains("A1002|TOTAL|300|30|", cells)
    End Sub

    <Fact>
    Public Sub TrialReportCard_Pdf_WritesEachStudentsCardIntoTheChosenFolder()
        dialogs = MakeClass()
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "AssessmentReportCard.pdf")
        ' The system settings' "Studentwise Pdf" option shows the button.
        setParams("STUDENTWISE_PDFFILE_REPORTCARDS", "True", conReg, Nothing)
        Dim f = OpenTrialCard()
        f.btnPdf.PerformClick()
        f.Close()
        Assert.Equal({"Assessment Report Card Pdf generated"}, Messages.ToArray())
        Assert.Equal({"Anu_A1001.pdf", "Binu_A1002.pdf"}, Directory.GetFiles(TestData.RunFolder, "*.pdf").Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n))
        Assert.Contains("English    50  40  80  B1", File.ReadAllText(Path.Combine(TestData.RunFolder, "Anu_A1001.pdf")))
    End Sub

    <Fact>
    Public Sub TrialReportCard_UploadToeSSOnline_PutsEachStudentsCardInTheBucketAndSendsTheList()
        dialogs = MakeClass()
        web.PointParams()
        web.AddPortalAccount("1", "secret")
        Dim f = OpenTrialCard()
        Dim cards = UploadToeSSOnline(web, dialogs, f, f.btnUploadToeSSOnline, "Assessment Report Card uploading completed")
        Assert.Contains(cards, Function(c) c.Contains("(Anu ") AndAlso c.Contains("English    50  40  80  B1"))
        Assert.Contains(cards, Function(c) c.Contains("(Binu ") AndAlso c.Contains("English    50  30  60  C1"))
    End Sub

    <Fact>
    Public Sub PeriodicalAssessmentReportCard_Export_SavesEachStudentsMarksAndTotal()
        dialogs = MakeClass()
        ' Periodic Assessment 1 of Term-1 made of the Periodical Test (PT1 converted to 10), and the
        ' figures mark entry worked out for it: English 8 and 6, Mathematics 9 and 7 of 10.
        Exec("INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (1, 6, 1, 101, 1, 1)")
        Exec("INSERT INTO USACoursePeriodicAssessmentDet (CoursePeriodicDetId, CoursePeriodicId, TrialId, ConvertScore, ConvertFunction) VALUES (1, 1, 105, 10, 'C')")
        Dim id As Integer = 0
        For Each subj In {New With {.CourseSubjectId = 101, .Marks = {8D, 6D}}, New With {.CourseSubjectId = 104, .Marks = {9D, 7D}}}
            id += 1
            Exec("INSERT INTO USAPeriodicAssessmentFinal (PAFinalId, CourseSubjectId, TermId, PeriodicAssessmentId) VALUES (?, ?, 1, 101)", id, subj.CourseSubjectId)
            For i As Integer = 0 To 1
                Dim markId As Integer = id * 10 + i
                Exec("INSERT INTO USAPeriodicAssessmentFinalMark (PAFinalMarkId, PAFinalId, AdmissionNo, TotalMark, TotalMarkInPer, TotalMaxMark, PTMark, PTMarkInPer, PTMaxMark) VALUES (?, ?, ?, ?, ?, 10, ?, ?, 10)",
                     markId, id, 1001 + i, subj.Marks(i), subj.Marks(i) * 10, subj.Marks(i), subj.Marks(i) * 10)
                Exec("INSERT INTO USAPeriodicAssessmentFinalMarkDet (PAFinalMarkDetId, PAFinalMarkId, AssessmentId, Mark, MarkInPer, MaxMark) VALUES (?, ?, 1, ?, ?, 10)",
                     markId, markId, subj.Marks(i), subj.Marks(i) * 10)
            Next
        Next
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "periodic.xlsx")
        Dim f = OpenPeriodicCard()
        f.btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim cells As String = String.Join("|", SavedCells(dialogs.SaveAs))
        ' Each subject's PT and total of 10 and its per cent; the total and per cent over the six subjects of the group.
        Assert.Contains("Anu|Adm.No.|:|A1001", cells)
        Assert.Contains("English|8|8|80|Language 2|Language 3|Mathematics|9|9|90|Science|Social Science|Total|17|28", cells)
        Assert.Contains("English|6|6|60|Language 2|Language 3|Mathematics|7|7|70|Science|Social Science|Total|13|22", cells)
    End Sub

    <Fact>
    Public Sub PeriodicalAssessmentReportCard_Export_ShowsTheSubjectTotalWhenTheLastAssessmentHasNoMark()
        dialogs = MakeClass()
        ' Periodic Assessment 1 of Term-1 made of the Periodical Test and the Note Book Submission;
        ' English has only its Periodical Test figure (8 of 10 and 6 of 10), no Note Book row.
        Exec("INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (1, 6, 1, 101, 1, 1)")
        Exec("INSERT INTO USACoursePeriodicAssessmentDet (CoursePeriodicDetId, CoursePeriodicId, TrialId, ConvertScore, ConvertFunction) VALUES (1, 1, 105, 10, 'C')")
        Exec("INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (2, 6, 1, 101, 2, ?)", CInt(gcnstNoteBookSubmissionId))
        Exec("INSERT INTO USACoursePeriodicAssessmentDet (CoursePeriodicDetId, CoursePeriodicId, TrialId, ConvertScore, ConvertFunction) VALUES (2, 2, 105, 5, 'C')")
        Exec("INSERT INTO USAPeriodicAssessmentFinal (PAFinalId, CourseSubjectId, TermId, PeriodicAssessmentId) VALUES (1, 101, 1, 101)")
        For i As Integer = 0 To 1
            Dim m As Decimal = {8D, 6D}(i)
            Exec("INSERT INTO USAPeriodicAssessmentFinalMark (PAFinalMarkId, PAFinalId, AdmissionNo, TotalMark, TotalMarkInPer, TotalMaxMark) VALUES (?, 1, ?, ?, ?, 15)", 10 + i, 1001 + i, m, m * 10)
            Exec("INSERT INTO USAPeriodicAssessmentFinalMarkDet (PAFinalMarkDetId, PAFinalMarkId, AssessmentId, Mark, MarkInPer, MaxMark) VALUES (?, ?, 1, ?, ?, 10)", 10 + i, 10 + i, m, m * 10)
        Next
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "periodic.xlsx")
        Dim f = OpenPeriodicCard()
        f.btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim cells As String = String.Join("|", SavedCells(dialogs.SaveAs))
        ' English's PT mark, then its total and per cent though the Note Book column is blank.
        Assert.Contains("English|8|8|80|Language 2", cells)
        Assert.Contains("English|6|6|60|Language 2", cells)
    End Sub

    <Fact>
    Public Sub CoScholasticReportCard_ExportAndPrint_SaveEachStudentsGrades()
        dialogs = MakeClass()
        ' Term-1 grades (3-point scale of Part-2, A=1, B=2) of Work Education (course subject 129,
        ' trial 101), entered for Anu (A) and Binu (B).
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (903, 231, 1, 101, 1, 0)")
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (3, 903, 129, 1)")
        Exec("INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate) VALUES (3, 3, 61, 1, '2019-09-01 00:00:00')")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, GradeId, Attendance) VALUES (30, 3, 1001, 1, 'P')")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, GradeId, Attendance) VALUES (31, 3, 1002, 2, 'P')")
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "coscholastic.xlsx")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCoScholasticReportCard)
        PickValue(f.cboCourse, 6)
        PickValue(f.cboDivision, 61)
        PickValue(f.cbocoScholasticTerm, 1)
        f.btnSelStudents.PerformClick()
        f.btnExport.PerformClick()
        ' Printing previews the same card and keeps it as prnDir's Temp.xlsx (C:\SCPRN\, under
        ' Mono's MONO_IOMAP a folder "C:" in the current folder).
        Dim printed As String = Path.Combine(TestData.RunFolder, "C:", "SCPRN", "Temp.xlsx")
        File.Delete(printed)
        f.btnPrint.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim cells As String = String.Join("|", SavedCells(dialogs.SaveAs))
        Assert.Contains("Anu|Roll No.", cells)
        Assert.Matches("Anu\|.*\|Work Education\|A\|.*Binu\|.*\|Work Education\|B\|", cells)
        Assert.Equal(cells, String.Join("|", SavedCells(printed)))
    End Sub

    <Fact>
    Public Sub TermReportCard_Export_SavesEachStudentsMarksAndTotal()
        dialogs = MakeClass()
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "term.xlsx")
        Dim f = OpenTermCard()
        f.btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim cells As String = String.Join("|", SavedCells(dialogs.SaveAs))
        ' Each subject's PT, term total and grand total of 10 and its per cent.
        Assert.Contains("Anu|Adm.No.|:|A1001", cells)
        Assert.Contains("English|8|8|8|80|Mathematics|9|9|9|90", cells)
        Assert.Contains("English|6|6|6|60|Mathematics|7|7|7|70", cells)
    End Sub

    <Fact>
    Public Sub TermReportCard_PromotionRemarks_CountEveryGradeBelowTheSchoolMinimum()
        dialogs = MakeClass()
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "term.xlsx")
        ' Subject-wise promotion on the term grade, with the 8-point scale's E split into E1
        ' (21-32) and E2 (0-20), both below the school minimum of 33.
        Exec("UPDATE USACoursePromotionSetting SET PromotionMethod=?", CInt(genumPromotionMethod.proMtInternalandTerminal))
        Exec("UPDATE USAGradeMaster SET GradeName='E1', MinPercentage=21 WHERE GradeId=16")
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (17, 9, 'E2', 3, 0, 0, 20)")
        Dim f = OpenTermCard()
        ' Mathematics is B1 for both; English is E1 for Anu and E2 for Binu, so each failing
        ' grade is held by one of them whichever the grade table lists first.
        Exec("UPDATE USACourseFinalTerm SET TermGradeId=11")
        Exec("UPDATE USACourseFinalTerm SET TermGradeId=16 WHERE FinalId=1")
        Exec("UPDATE USACourseFinalTerm SET TermGradeId=17 WHERE FinalId=2")
        f.chkPromotionalRemarks.Checked = True
        f.btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim cells As String = String.Join("|", SavedCells(dialogs.SaveAs))
        Assert.Matches("(?s)A1001.*Needs Improvement.*A1002.*Needs Improvement", cells)
    End Sub

    <Fact>
    Public Sub TermReportCard_UploadToeSSOnline_PutsEachStudentsCardInTheBucketAndSendsTheList()
        dialogs = MakeClass()
        web.PointParams()
        web.AddPortalAccount("1", "secret")
        Dim f = OpenTermCard()
        Dim cards = UploadToeSSOnline(web, dialogs, f, f.btnUploadToeSSOnline, "Term Report Card uploading completed")
        Assert.Contains(cards, Function(c) c.Contains("Name  :  Anu") AndAlso c.Contains("(English    8  8    8    80)"))
        Assert.Contains(cards, Function(c) c.Contains("Name  :  Binu") AndAlso c.Contains("(English    6  6    6    60)"))
    End Sub

    <Fact>
    Public Sub TermReportCard_PercentileRank_CountsTheRankedStudentsWithALowerTermTotal()
        dialogs = MakeClass()
        Dim f = OpenTermCard()
        ' The Term-1 rank list as rank generation saves it: Anu (17 of 20) first, Binu (13) second.
        Exec("INSERT INTO USATermRankList (RankListId, CourseId, PromotionSettingId, AdmissionNo, TermId, DivisionRank, CourseRank) VALUES (1, 6, 1, 1001, 1, 1, 1)")
        Exec("INSERT INTO USATermRankList (RankListId, CourseId, PromotionSettingId, AdmissionNo, TermId, DivisionRank, CourseRank) VALUES (2, 6, 1, 1002, 1, 2, 2)")
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        f.GetType().GetMethod("getRank", flags).Invoke(f, Nothing)
        Dim percentile = f.GetType().GetMethod("getPercentileRank", flags)
        Assert.Equal(50D, CDec(percentile.Invoke(f, New Object() {1001, 2})))
        Assert.Equal(0D, CDec(percentile.Invoke(f, New Object() {1002, 2})))
        f.Close()
    End Sub

    ''' <summary>
    ''' The term report card of Term-1 opened as mnuTermReportCard does, class and students chosen,
    ''' with the figures the final tabulation worked out from PT1 (internal, of 10) for English
    ''' (course subject 101) and Mathematics (104): Anu 8 and 9, Binu 6 and 7.
    ''' </summary>
    Private Function OpenTermCard() As frmTermReportCard
        Exec("INSERT INTO USACourseFinalSetting (FinalSettingId, CourseSubjectAssessmentId, TermId, AvgBestSum, AvgBestCount) VALUES (1, 101, 1, 'A', 1)")
        Exec("INSERT INTO USACourseFinalSetting (FinalSettingId, CourseSubjectAssessmentId, TermId, AvgBestSum, AvgBestCount) VALUES (2, 116, 1, 'A', 1)")
        Exec("INSERT INTO USACourseFinalSettingDet (FinalSettingDetId, FinalSettingId, TrialId) VALUES (1, 1, 105)")
        Exec("INSERT INTO USACourseFinalSettingDet (FinalSettingDetId, FinalSettingId, TrialId) VALUES (2, 2, 105)")
        Dim id As Integer = 0
        For Each subj In {New With {.CourseSubjectId = 101, .Marks = {8D, 6D}}, New With {.CourseSubjectId = 104, .Marks = {9D, 7D}}}
            For i As Integer = 0 To 1
                id += 1
                Dim m As Decimal = subj.Marks(i)
                Exec("INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?, ?, ?)", id, subj.CourseSubjectId, 1001 + i)
                Exec("INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, InternalMark, InternalMaxMark, InternalMarkInPer, TermMark, TermMaxMark, TermMarkInPer) VALUES (?, ?, 1, ?, 10, ?, ?, 10, ?)",
                     id, id, m, m * 10, m, m * 10)
                Exec("INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, Attendance, Mark, MaxMark) VALUES (?, ?, 1, 'P', ?, 10)", id, id, m)
            Next
        Next
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmTermReportCard)
        PickValue(f.cboCourse, 6)
        PickValue(f.cboDivision, 61)
        PickValue(f.cboTerm, 1)
        f.btnSelStudents.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub PeriodicalAssessmentReportCard_ExportOnlyGrade_ShowsLaterGradesWhenTheFirstAssessmentHasNone()
        dialogs = MakeClass()
        ' Promotion by internal or terminal (PT, NB + SE table) with Periodic Assessment 1 made of the
        ' Periodical Test, the Note Book Submission and the Subject Enrichment; Mathematics is an
        ' additional subject. Anu has Note Book (B1) and Subject Enrichment (B2) grades in English and
        ' Mathematics but no Periodical Test row.
        Exec("UPDATE USACoursePromotionSetting SET PromotionMethod=?", CInt(genumPromotionMethod.proMtInternalorTerminal))
        Exec("UPDATE USACourseSubjectAssessment SET ConsiderPromotion='N' WHERE CourseSubjectId=104")
        For Each a In {CInt(gcnstPeriodicalTestId), CInt(gcnstNoteBookSubmissionId), CInt(gcnstSubjectEnrichmentActivityId)}
            Exec("INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (?, 6, 1, 101, ?, ?)", a, a, a)
            Exec("INSERT INTO USACoursePeriodicAssessmentDet (CoursePeriodicDetId, CoursePeriodicId, TrialId, ConvertScore, ConvertFunction) VALUES (?, ?, 105, 5, 'C')", a, a)
        Next
        Dim grade = Function(name As String) Exec("SELECT GradeId FROM USAGradeMaster WHERE GradeTypeId=3 AND GradeName=?", name)
        For Each id In {1, 2}
            Exec("INSERT INTO USAPeriodicAssessmentFinal (PAFinalId, CourseSubjectId, TermId, PeriodicAssessmentId) VALUES (?, ?, 1, 101)", id, {101, 104}(id - 1))
            Exec("INSERT INTO USAPeriodicAssessmentFinalMark (PAFinalMarkId, PAFinalId, AdmissionNo, TotalMark, TotalMarkInPer, TotalMaxMark, InternalGradeId, PTInternalGradeId) VALUES (?, ?, 1001, 7, 70, 10, ?, ?)", id, id, grade("C1"), grade("C2"))
            Exec("INSERT INTO USAPeriodicAssessmentFinalMarkDet (PAFinalMarkDetId, PAFinalMarkId, AssessmentId, Mark, MarkInPer, MaxMark, GradeId) VALUES (?, ?, ?, 4, 80, 5, ?)", id * 10 + 2, id, CInt(gcnstNoteBookSubmissionId), grade("B1"))
            Exec("INSERT INTO USAPeriodicAssessmentFinalMarkDet (PAFinalMarkDetId, PAFinalMarkId, AssessmentId, Mark, MarkInPer, MaxMark, GradeId) VALUES (?, ?, ?, 3, 60, 5, ?)", id * 10 + 3, id, CInt(gcnstSubjectEnrichmentActivityId), grade("B2"))
        Next
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "periodic.xlsx")
        Dim f = OpenPeriodicCard()
        f.chkShowOnlyGrade.Checked = True
        f.btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim cells As String = String.Join("|", SavedCells(dialogs.SaveAs))
        ' The Periodical Test cell stays blank; the Note Book and Subject Enrichment grades follow,
        ' then the internal and overall grades.
        Assert.Contains("|English|B1|B2|C1|C2|", cells)
        Assert.Contains("|Mathematics|B1|B2|C1|C2|", cells)
    End Sub

    <Fact>
    Public Sub PeriodicalAssessmentReportCard_ExportOnlyGradeNewTabulation_ShowsLaterGradesWhenTheFirstAssessmentHasNone()
        dialogs = MakeClass()
        ' Course VI on the new tabulation, promotion by internal or terminal (PPT, MA + PF + SE
        ' table), Periodic Assessment 1 made of the Pen Paper Test, the Multiple Assessment, the
        ' Portfolio and the Subject Enrichment; Mathematics is an additional subject. Anu has MA (B1),
        ' PF (B2) and SE (A2) grades in English and Mathematics but no Pen Paper Test row.
        Exec("INSERT INTO USATabulationMethod (MethodId, CourseId, TabulationYear) VALUES (901, 6, ?)", gls2019AcademicYr)
        Exec("UPDATE USACoursePromotionSetting SET PromotionMethod=?", CInt(genumPromotionMethod.proMtInternalorTerminal))
        Dim assessments = {CInt(gcnstPenPaperTestId), CInt(gcnstMultipleAssessmentId), CInt(gcnstPortfolioId), CInt(gcnstSubjectEnrichmentActivityId)}
        Exec("UPDATE USACourseSubjectAssessment SET ConsiderPromotion='N' WHERE CourseSubjectId=104")
        For i As Integer = 0 To 3
            ' The course's Subject Enrichment rows come third in order; the other three are added before it.
            If i < 3 Then
                For Each cs In {101, 104}
                    Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?, ?, ?, 10, ?, ?)", 9000 + cs * 10 + i, cs, assessments(i), i, If(cs = 101, "Y", "N"))
                Next
            End If
            Exec("INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (?, 6, 1, 101, ?, ?)", i + 1, i + 1, assessments(i))
            Exec("INSERT INTO USACoursePeriodicAssessmentDet (CoursePeriodicDetId, CoursePeriodicId, TrialId, ConvertScore, ConvertFunction) VALUES (?, ?, 105, 5, 'C')", i + 1, i + 1)
        Next
        Dim grade = Function(name As String) Exec("SELECT GradeId FROM USAGradeMaster WHERE GradeTypeId=3 AND GradeName=?", name)
        For Each id In {1, 2}
            Exec("INSERT INTO USAPeriodicAssessmentFinal (PAFinalId, CourseSubjectId, TermId, PeriodicAssessmentId) VALUES (?, ?, 1, 101)", id, {101, 104}(id - 1))
            Exec("INSERT INTO USAPeriodicAssessmentFinalMark (PAFinalMarkId, PAFinalId, AdmissionNo, TotalMark, TotalMarkInPer, TotalMaxMark, InternalGradeId, PTInternalGradeId) VALUES (?, ?, 1001, 12, 80, 15, ?, ?)", id, id, grade("C1"), grade("C2"))
            For i As Integer = 1 To 3
                Exec("INSERT INTO USAPeriodicAssessmentFinalMarkDet (PAFinalMarkDetId, PAFinalMarkId, AssessmentId, Mark, MarkInPer, MaxMark, GradeId) VALUES (?, ?, ?, 4, 80, 5, ?)", id * 10 + i, id, assessments(i), grade({"B1", "B2", "A2"}(i - 1)))
            Next
        Next
        dialogs.SaveAs = Path.Combine(TestData.RunFolder, "periodic.xlsx")
        Dim f = OpenPeriodicCard()
        f.chkShowOnlyGrade.Checked = True
        f.btnExport.PerformClick()
        f.Close()
        Assert.Empty(Messages)
        Dim cells As String = String.Join("|", SavedCells(dialogs.SaveAs))
        ' The Pen Paper Test cell stays blank; the other three grades follow, then the internal and
        ' overall grades.
        Assert.Contains("|English|B1|B2|A2|C1|C2|", cells)
        Assert.Contains("|Mathematics|B1|B2|A2|C1|C2|", cells)
    End Sub

    <Fact>
    Public Sub PeriodicalAssessmentReportCard_PercentileRank_CountsTheStudentsWithALowerTotal()
        dialogs = MakeClass()
        ' Periodic Assessment 1 of the Periodical Test with English and Mathematics totals of Anu
        ' (8 + 9) and Binu (6 + 7), and the rank list generated for it (Anu 1, Binu 2).
        Exec("INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (1, 6, 1, 101, 1, 1)")
        Dim id As Integer = 0
        For Each subj In {New With {.CourseSubjectId = 101, .Marks = {8D, 6D}}, New With {.CourseSubjectId = 104, .Marks = {9D, 7D}}}
            id += 1
            Exec("INSERT INTO USAPeriodicAssessmentFinal (PAFinalId, CourseSubjectId, TermId, PeriodicAssessmentId) VALUES (?, ?, 1, 101)", id, subj.CourseSubjectId)
            For i As Integer = 0 To 1
                Exec("INSERT INTO USAPeriodicAssessmentFinalMark (PAFinalMarkId, PAFinalId, AdmissionNo, TotalMark, TotalMarkInPer, TotalMaxMark) VALUES (?, ?, ?, ?, ?, 10)", id * 10 + i, id, 1001 + i, subj.Marks(i), subj.Marks(i) * 10)
            Next
        Next
        For i As Integer = 0 To 1
            Exec("INSERT INTO USAPeriodicRankList (RankListId, CourseId, PromotionSettingId, AdmissionNo, TermId, PeriodicAssessmentId, DivisionRank, CourseRank, DivisionPercRank, CoursePercRank) VALUES (?, 6, 1, ?, 1, 101, ?, ?, ?, ?)", i + 1, 1001 + i, i + 1, i + 1, 50 - i * 50, 50 - i * 50)
        Next
        Dim f = OpenPeriodicCard()
        f.rdbCourseWiseRank.Checked = True
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        GetType(frmPeriodicalAssessmentReportCard).GetMethod("getRank", flags).Invoke(f, Nothing)
        Dim percentile = Function(admNo As Integer) CDec(GetType(frmPeriodicalAssessmentReportCard).GetMethod("getPercentileRank", flags).Invoke(f, {admNo, 2}))
        Dim anu = percentile(1001), binu = percentile(1002)
        f.Close()
        Assert.Equal(50D, anu)
        Assert.Equal(0D, binu)
    End Sub

    ''' <summary>The card of Periodic Assessment 1 of Term-1, class and students chosen as the user does.</summary>
    Private Function OpenPeriodicCard() As frmPeriodicalAssessmentReportCard
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmPeriodicalAssessmentReportCard)
        PickValue(f.cboCourse, 6)
        PickValue(f.cboDivision, 61)
        PickValue(f.cboTerm, 1)
        PickValue(f.cboPeriodicalAssessment, 101)
        f.btnSelStudents.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub PeriodicalAssessmentReportCard_PromotionRule_RefusesCourseWithoutSettingOrGroupLackingInternals()
        dialogs = MakeClass()
        ' Periodic Assessment 1 holds only the Periodical Test (no note book submission or subject enrichment).
        Exec("INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (1, 6, 1, 101, 1, 1)")
        Exec("DELETE FROM USACoursePromotionSetting")
        Dim f = OpenPeriodicCard()
        f.btnExport.PerformClick()
        ' Promotion by internal or terminal needs PT, NB and SE in the group.
        Exec("INSERT INTO USACoursePromotionSetting (PromotionSettingId, CourseId, PromotionMethod) VALUES (1, 6, ?)", CInt(genumPromotionMethod.proMtInternalorTerminal))
        f.btnExport.PerformClick()
        f.Close()
        Assert.Equal({"Course Promotion Settings not done", "Can't show Report Card; Incorrect Periodic Assessment Settings"}, Messages.ToArray())
    End Sub
End Class
