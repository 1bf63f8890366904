Imports System.Windows.Forms
Imports RALLEREL
Imports Xunit

''' <summary>
''' Mark entry jobs, third part: termly conversion (frmFinalAssessment), remarks entry with its mark
''' details and the mark description dialog, through each screen's own buttons. The course
''' settings are those of MarkEntryTests.AddCourseSettings (course 901, trial 901 of term 901).
''' </summary>
Public Class MarkEntry3Tests
    Private Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        MarkEntryTests.Choose(frm, cbo, value)
    End Sub

    ''' <summary>Trial marks of the two students of course 901 for trial 901 (max. mark 25).</summary>
    Private Shared Sub AddTrialMarks(ByVal mark1 As Decimal, ByVal mark2 As Decimal)
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (901, 901, 901, 901)")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (9011, 901, 9001, ?, 'P')", mark1)
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (9012, 901, 9002, ?, 'P')", mark2)
    End Sub

    <Fact>
    Public Sub TermlyConversion_GenerateWritesTheTermFigures()
        StartPatched()
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (901, 'Primary', 1)")
        MarkEntryTests.AddCourseSettings()
        Exec("UPDATE Courses SET SectionID=901 WHERE CourseID=901")
        Exec("INSERT INTO USACourseFinalSetting (FinalSettingId, CourseSubjectAssessmentId, TermId, AvgBestSum, IsDirectSum) VALUES (901, 901, 901, 'A', 'N')")
        Exec("INSERT INTO USACourseFinalSettingDet (FinalSettingDetId, FinalSettingId, TrialId) VALUES (901, 901, 901)")
        AddTrialMarks(20, 10)
        Dim f = Open(New frmFinalAssessment)
        Choose(f, f.cboSection, 901)
        Choose(f, f.CboCourse, 901)
        Choose(f, f.cboTerm, 901)
        Choose(f, f.cboSubject, 901)
        f.btnGenerate.PerformClick()
        f.Close()
        Assert.True(Messages.Any(Function(m) m IsNot Nothing AndAlso m.Contains("Generated Successfully")), String.Join(" | ", Messages))
        Dim dt = getDataTable("SELECT USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMaxMark, USACourseFinalAssessment.Mark FROM (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId WHERE USACourseFinalTerm.TermId=901 ORDER BY USACourseFinalOverAll.AdmissionNo", conSchool)
        Assert.Equal(2, dt.Rows.Count)
        Assert.True(CDec(dt.Rows(0)("Mark")) > CDec(dt.Rows(1)("Mark")))
    End Sub
End Class
