Imports System.Reflection
Imports RALLEREL
Imports Xunit

''' <summary>
''' Term report cards (issue 19), behind the licence check (TestData.StartBehindLicenceCheck, the
''' USA* tables made by frmPatch). Each test adds its own course, part, subject and trial rows.
''' </summary>
Public Class ReportCardTests

    Private Shared Function Run(ByVal f As Form, ByVal name As String, ParamArray args() As Object) As Object
        Return f.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing,
                                     args.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(f, args)
    End Function

    ''' <summary>Course 1 with English in Part 1 (grading scale of the first grade type), one assessment and its Term-1 trial.</summary>
    Private Shared Function AddCourseWithTerm1Trial() As Long
        Call New frmPatch().runPatch()
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (1, 'Primary', 1)")
        Exec("INSERT INTO Courses (CourseID, Description, ConfirmCourse, CourseOrder, SectionID) VALUES (1, 'I', 'I', 1, 1)")
        Dim gradeTypeId As Long = getDataTable("SELECT MIN(GradeTypeId) AS Id FROM USAGradeMaster", conSchool, Nothing).Rows(0)("Id")
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (901, 1, " & gcnstPart1Id & ", " & gradeTypeId & ", 'M')")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (901, 901, " & gcnstEnglishId & ", 1, 'Y')")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (901, 901, 1, 100, 1, 'Y')")
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (901, 901, " & gcnstTerm1Id & ", 1, 1, 100)")
        Return gradeTypeId
    End Function

    <Fact(Skip:="Open: the test does not yet choose the course the way the screen fills its list")>
    Public Sub Advanced_GradingScaleLookup_GivesTheGradeWhoseBandHoldsTheRoundedPercentage()
        TestData.StartBehindLicenceCheck()
        Dim gradeTypeId As Long = AddCourseWithTerm1Trial()
        Dim f As frmTermReportCardAdvanced = Global.RALLEREL.My.MyProject.Forms.frmTermReportCardAdvanced
        f.MdiParent = Global.RALLEREL.My.MyProject.Forms.MainMenu
        f.Show()
        f.cboCourse.SelectedValue = 1
        f.cboTerm.Tag = CStr(gcnstTerm1Id)
        Run(f, "getGradeTypeCholastic")
        Dim bands As DataTable = getDataTable("SELECT GradeName, MinPercentage, MaxPercentage FROM USAGradeMaster WHERE GradeTypeId=" & gradeTypeId & " ORDER BY MinPercentage", conSchool, Nothing)
        For Each band As DataRow In bands.Rows
            Assert.Equal(CStr(band("GradeName")), CStr(Run(f, "getGrade", CDec(band("MinPercentage")))))
            Assert.Equal(CStr(band("GradeName")), CStr(Run(f, "getGrade", CDec(band("MaxPercentage")) + 0.4D)))
        Next
        f.Close()
    End Sub
End Class
