Imports System.Reflection
Imports RALLEREL
Imports Xunit

''' <summary>
''' Term report card, multiple terms (frmTermReportCardAdvanced), opened as
''' mnuTermReportCardMultiple opens it, behind the licence check with the USA* tables made by
''' frmPatch (TestData.StartPatched). Each test adds its own class (CardClass), its grading scale and
''' the termly-conversion rows the card reads. Pickers and the Save As dialog are answered by Answer.
''' </summary>
Public Class TermReportCardAdvancedTests
    Implements IDisposable

    ''' <summary>Answers the picker and the Save As dialog (ReportCardsWithMarksTests).</summary>
    Private dialogs As CardDialogs

    ''' <summary>
    ''' xUnit makes a new instance of this class for each test and calls Dispose after it, so the
    ''' dialog answerer of one test stops before the next test starts. It is Nothing when a test
    ''' ends before any screen is opened.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If dialogs IsNot Nothing Then dialogs.Dispose()
    End Sub

    ''' <summary>
    ''' Calls a private instance method of the screen by name. The overload is picked from the
    ''' runtime types of the arguments, so 50D finds a Decimal parameter and (1001, 2) finds two
    ''' Integers. With no arguments, the parameterless method is found. A Nothing argument throws at
    ''' a.GetType(). A Sub returns Nothing.
    ''' </summary>
    Private Shared Function Run(ByVal f As Form, ByVal name As String, ParamArray args() As Object) As Object
        Return f.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing,
                                     args.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(f, args)
    End Function

    ''' <summary>The class and the screen, with course, division and Term-1 chosen as the user does.</summary>
    Private Function OpenWithClass(ByVal withMarks As Boolean, Optional ByVal schoolMinimum As String = Nothing) As frmTermReportCardAdvanced
        ' Fresh data with the USA* tables, so every test starts from the same seed.
        StartPatched()
        ' The school minimum goes into the Register parameters before the class is made and the
        ' screen opens. Tests that pass nothing keep the seed value.
        If schoolMinimum IsNot Nothing Then setParams("USA_INTERNAL_PROMOTION_MINPER", schoolMinimum, conReg, Nothing)
        ' With withMarks False, the class has no converted marks. The last test relies on that for
        ' its "Mark Entry not generated" message.
        CardClass.Make(withMarks)
        ' The answerer must exist before the screen opens, because the picker and the Save As
        ' dialog are modal and appear during button clicks.
        dialogs = New CardDialogs
        Dim f As frmTermReportCardAdvanced = Open(Global.RALLEREL.My.MyProject.Forms.frmTermReportCardAdvanced)
        ' Course, then division, then term, in the order the user picks them.
        CardClass.Choose(f, f.cboCourse, CardClass.CourseId)
        CardClass.Choose(f, f.cboDivision, CardClass.DivisionId)
        CardClass.Choose(f, f.cboTerm, gcnstTerm1Id)
        Return f
    End Function

    ''' <summary>Selects the students, exports their cards to the named workbook as the user does, and reads it back.</summary>
    Private Function ExportCards(ByVal f As frmTermReportCardAdvanced, ByVal fileName As String) As List(Of String)
        ' The student picker shown by this click is answered by dialogs.
        f.btnSelStudents.PerformClick()
        ' The Save As answer is set before the export click, because the dialog is shown during
        ' that click. The file goes in this test's own run folder.
        dialogs.SaveAs = IO.Path.Combine(RunFolder, fileName)
        f.btnExport.PerformClick()
        ' The screen is closed before the file is read back.
        f.Close()
        ' Any message box raised during selection or export fails the test here.
        Assert.Empty(Messages)
        ' The card comes back as cell texts, so the tests below match whole strings such as "Name
        ' : Anu".
        Return CardClass.ReadBack(dialogs.SaveAs)
    End Function

    <Fact>
    Public Sub Advanced_GradingScaleLookup_GivesTheGradeWhoseBandHoldsTheRoundedPercentage()
        Dim f = OpenWithClass(False)
        ' The grading scale is loaded first, because getGrade looks grades up in it.
        Run(f, "getGradeTypeCholastic")
        ' The percentage is rounded before the band lookup. 49.5 rounds to 50 and is an A; 49.4
        ' rounds to 49 and is a B. 100.4 rounds to 100 and stays in the A band.
        Assert.Equal("A", CStr(Run(f, "getGrade", 50D)))
        Assert.Equal("A", CStr(Run(f, "getGrade", 100.4D)))
        Assert.Equal("A", CStr(Run(f, "getGrade", 49.5D)))
        Assert.Equal("B", CStr(Run(f, "getGrade", 49.4D)))
        Assert.Equal("B", CStr(Run(f, "getGrade", 0D)))
        f.Close()
    End Sub

    <Fact>
    Public Sub Advanced_Export_SavesEachStudentsCardWithMarksTotalsAndGrade()
        Dim f = OpenWithClass(True)
        ' Choosing Term-1 for attendance puts the attendance line on each card.
        CardClass.Choose(f, f.cboAttendanceTerm, gcnstTerm1Id)
        Dim card As List(Of String) = ExportCards(f, "TermCard.xlsx")
        Assert.Contains("Name : Anu", card)
        Assert.Contains("Name : Binu", card)
        ' Anu: Test Subject 60/80 (A), Maths 36/80 (B): 96/160, 60%, A.
        Assert.Equal(2, card.Where(Function(c) c = "Test Subject").Count)
        ' Anu's 60 + 36 = 96 of 80 + 80 = 160, which is 60%.
        Assert.Contains("96/160", card)
        Assert.Contains("60", card)
        ' Binu: 40/80 (A) and 20/80 (B): 60/160, 37.5% shown rounded, B.
        Assert.Contains("60/160", card)
        ' Binu's 40 + 20 = 60 of 160 is 37.5%, and the card shows it rounded to 38.
        Assert.Contains("38", card)
        ' 40 days of 50 gives the 80% shown.
        Assert.Contains("Attendance : 40/50 (80%)", card)
        ' The promotion rule: a subject graded below the school's minimum (B in Maths) needs improvement.
        Assert.Equal(2, card.Where(Function(c) c = "Result :    Needs Improvement").Count)
    End Sub

    <Fact>
    Public Sub Advanced_Export_NoGradeBelowTheSchoolMinimum_SaysQualified()
        ' The minimum is passed as the text "0", as setParams stores it.
        Dim f = OpenWithClass(True, "0")
        CardClass.Choose(f, f.cboAttendanceTerm, gcnstTerm1Id)
        ' A school minimum of 0%: no grade lies below it, so no subject holds a student back.
        Assert.Equal(2, ExportCards(f, "TermCard.xlsx").Where(Function(c) c = "Result :    Qualified for Promotion to Higher Class").Count)
    End Sub

    <Fact>
    Public Sub Advanced_CoScholasticRemarkLegend_EndsWithTheLastGradeThatHasARemark()
        Dim f = OpenWithClass(False)
        ' A Part-2 subject of Term-1 graded on scale 902: A "Good", B without a remark.
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 902, "Co Scale")
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, GradeRemarks) VALUES (?,?,?,?,?,?)", 9021, 1, "A", 902, 2, "Good")
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint) VALUES (?,?,?,?,?)", 9022, 2, "B", 902, 1)
        ' A Part-2 course part graded on scale 902 (entry method "G"), under the class's course.
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", 902, CardClass.CourseId, CInt(gcnstPart2Id), 902, "G")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 903, "Art", "ART", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 903, 902, 903, 3, "Y")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 903, 903, 4, 100, 1, "Y")
        ' The trial is in Term-1, the term OpenWithClass chose, so Art counts as a Term-1
        ' co-scholastic subject.
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", 903, 903, CInt(gcnstTerm1Id), 110, 1, 80)
        ' Builds the legend into the private field read below.
        Run(f, "getGradeType_Co_scholastic")
        ' Only A has a remark, so the legend is "A : Good" with nothing after it for B.
        Assert.Equal("A : Good", CStr(f.GetType().GetField("gradeRemarks_Co_Scholastic", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
        f.Close()
    End Sub

    <Fact>
    Public Sub Advanced_AllCoScholasticTermsWithDisciplineTools_ExportsTheOverallDiscipline()
        ' This test sets up the screen itself, because its term choices differ from OpenWithClass.
        StartPatched()
        CardClass.Make(True)
        ' Term-2 marks of both subjects, so that "All" terms reads 1,2.
        For Each id In {901, 902}
            Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", id + 10, id, CInt(gcnstTerm2Id), 110, 1, 80)
            ' A Term-2 final setting for each assessment (AvgBestSum "A", best count 1). Ids are
            ' offset by 10 from 901 and 902.
            Exec("INSERT INTO USACourseFinalSetting (FinalSettingId, CourseSubjectAssessmentId, TermId, AvgBestSum, AvgBestCount, SumBestCount) VALUES (?,?,?,?,?,?)", id + 10, id, CInt(gcnstTerm2Id), "A", 1, 1)
        Next
        For finalId As Integer = 900 To 903
            ' Each final row 900 to 903 gets a Term-2 figure of 40 of 80 (50%), with the same term
            ' and promotion grade. Ids are offset by 10.
            Exec("INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, TerminalMark, TerminalMaxMark, TerminalMarkInPer, TermMark, TermMaxMark, TermMarkInPer, TermGradeId, PromotionGradeId) VALUES (?,?,?,?,?,?,?,?,?,?,?)",
                 finalId + 10, finalId, CInt(gcnstTerm2Id), 40, 80, 50, 40, 80, 50, 9011, 9011)
            Exec("INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, Mark, MaxMark, AssessmentGradeId) VALUES (?,?,?,?,?,?)", finalId + 10, finalId + 10, 4, 40, 80, 9011)
        Next
        ' Part 3: Discipline, Term-1, with one tool shown on the card.
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", 903, CardClass.CourseId, CInt(gcnstPart3Id), 901, "G")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 903, "Discipline", "DIS", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 903, 903, 903, 1, "Y")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 903, 903, 4, 100, 1, "Y")
        ' The Discipline subject's Term-1 trial, maximum 10.
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", 903, 903, CInt(gcnstTerm1Id), 110, 1, 10)
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 901, "Regularity")
        ' The Regularity tool (max 10) is marked to be shown on the report card.
        Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder, ShowToolInReportCard) VALUES (?,?,?,?,?,?)", 901, 903, 901, 10, 1, "Y")
        dialogs = New CardDialogs
        Dim f As frmTermReportCardAdvanced = Open(Global.RALLEREL.My.MyProject.Forms.frmTermReportCardAdvanced)
        CardClass.Choose(f, f.cboCourse, CardClass.CourseId)
        CardClass.Choose(f, f.cboDivision, CardClass.DivisionId)
        ' The term value -9999 is chosen in place of a single term. The Term-2 rows above exist so
        ' that this choice covers terms 1 and 2.
        CardClass.Choose(f, f.cboTerm, -9999)
        ' Both checks are set before the co-scholastic term is chosen, as the user would set them.
        f.chkShowCo_Scholastic_Subjects.Checked = True
        f.chkShowTools.Checked = True
        CardClass.Choose(f, f.cbocoScholasticTerm, -9999)
        CardClass.Choose(f, f.cboAttendanceTerm, gcnstTerm1Id)
        Dim card As List(Of String) = ExportCards(f, "TermCardAll.xlsx")
        ' Each of the two students' cards carries one "Overall Discipline" line.
        Assert.Equal(2, card.Where(Function(c) c = "Overall Discipline").Count)
    End Sub

    <Fact>
    Public Sub Advanced_PercentileRank_CountsTheRankedStudentsWithALowerTermTotal()
        Dim f = OpenWithClass(True)
        ' The Term-1 rank list as rank generation saves it: Anu (96 of 160) first, Binu (60) second.
        Exec("INSERT INTO USATermRankList (RankListId, CourseId, PromotionSettingId, AdmissionNo, TermId, DivisionRank, CourseRank) VALUES (?,?,?,?,?,?,?)", 901, CardClass.CourseId, 901, 1001, CInt(gcnstTerm1Id), 1, 1)
        Exec("INSERT INTO USATermRankList (RankListId, CourseId, PromotionSettingId, AdmissionNo, TermId, DivisionRank, CourseRank) VALUES (?,?,?,?,?,?,?)", 902, CardClass.CourseId, 901, 1002, CInt(gcnstTerm1Id), 2, 2)
        ' The scholastic term is worked out before the ranks are read. getPercentileRank then uses
        ' both.
        Run(f, "getScholastic_TermId")
        Run(f, "getRank")
        ' Of the 2 ranked students, 1 (Binu) has a lower total than Anu: 1/2 × 100 = 50. No one is
        ' below Binu, so 0/2 gives 0.
        Assert.Equal(50D, CDec(Run(f, "getPercentileRank", 1001, 2)))
        Assert.Equal(0D, CDec(Run(f, "getPercentileRank", 1002, 2)))
        f.Close()
    End Sub

    <Fact>
    Public Sub Advanced_ClassWithoutConvertedMarks_SaysMarkEntryNotGenerated()
        Dim f = OpenWithClass(False)
        f.btnSelStudents.PerformClick()
        ' No Save As answer is set, so the export stops on its check for converted marks.
        f.btnExport.PerformClick()
        f.Close()
        ' That check's message must be the only one shown.
        Assert.Equal({"Mark Entry not generated for Term-1"}, Messages.ToArray())
    End Sub
End Class
