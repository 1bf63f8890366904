Imports RALLEREL
Imports Xunit

''' <summary>
''' Mark entry of sub-subject tool marks, and the refusals of the tool, criteria and
''' sub-subject entry screens where they take their own code (the trial screen's are in
''' TrialMarkEntryTests). Course settings as in TrialMarkEntryTests.AddCourseSettings, sub-subjects, tools and
''' criteria as in ToolCriteriaSubSubjectAndAttendanceTests.
''' </summary>

Public Class SubSubjectToolMarksAndEntryRefusalsTests
    Private Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        TrialMarkEntryTests.Choose(frm, cbo, value)
    End Sub

    ''' <summary>Tools of sub-subject Grammar (course sub-subject trial 901, max 10): Oral (max 4) and Written (max 6).</summary>
    Private Shared Sub AddSubSubjectTools()
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 901, "Oral")
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 902, "Written")
        Exec("INSERT INTO USACourseSubSubjectTrialTool (CourseSubSubjectTrialToolId, CourseSubSubjectTrialId, ToolId, MaxMark, ToolOrder, ShowToolInReportCard) VALUES (?,?,?,?,?,?)", 901, 901, 901, 4, 1, "Y")
        Exec("INSERT INTO USACourseSubSubjectTrialTool (CourseSubSubjectTrialToolId, CourseSubSubjectTrialId, ToolId, MaxMark, ToolOrder, ShowToolInReportCard) VALUES (?,?,?,?,?,?)", 902, 901, 902, 6, 2, "Y")
    End Sub

    Private Shared Function OpenSubSubjectToolMarkEntry() As frmSubSubjectToolMarkEntry
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmSubSubjectToolMarkEntry)
        Choose(f, f.cboCourse, 901)
        Choose(f, f.cboDivision, 901)
        Choose(f, f.cboPart, 901)
        Choose(f, f.cboSubject, 901)
        Choose(f, f.cboSubSubject, 902)
        Choose(f, f.cboAssessment, 901)
        Choose(f, f.cboTerm, 901)
        Choose(f, f.cboTrial, 901)
        f.btnView.PerformClick()
        Return f
    End Function

    ''' <summary>Presses a key in the grid's editing box of a cell, as the user does.</summary>
    Private Shared Sub PressKey(grid As DataGridView, row As Integer, col As Integer, key As Keys)
        grid.CurrentCell = grid.Rows(row).Cells(col)
        grid.BeginEdit(True)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid.EditingControl, {New KeyEventArgs(key)})
        grid.EndEdit()
    End Sub

    Private Shared Function Refusals() As Integer
        Return Messages.Where(Function(m) m = "User has no power to view this data").Count()
    End Function

    ''' <summary>Whether the grid shows student 9001.</summary>
    Private Shared Function ShowsStudents(grid As DataGridView) As Boolean
        Return grid.Rows.Cast(Of DataGridViewRow).Any(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) "9001" = CStr(c.Value)))
    End Function

    <Fact>
    Public Sub SubSubjectToolMarksAreSavedWithTheAbsenteeAndFoundOnReopen()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        ToolCriteriaSubSubjectAndAttendanceTests.AddSubSubjects()
        AddSubSubjectTools()
        Dim f = OpenSubSubjectToolMarkEntry()
        Dim g = f.dgvSubSubjectToolMarkEntry
        ToolCriteriaSubSubjectAndAttendanceTests.Type(g, 2, 5, "3") : ToolCriteriaSubSubjectAndAttendanceTests.Type(g, 2, 6, "5.5")
        PressKey(g, 3, 4, Keys.A)
        Assert.Equal(8.5D, CDec(g.Rows(2).Cells(7).Value))
        f.btnSave.PerformClick()
        f.Close()
        Assert.Contains(Messages, Function(m) m IsNot Nothing AndAlso m.Contains("Saved Successfully"))
        Dim marks = getDataTable("SELECT D.AdmissionNo, D.Mark, D.Attendance FROM USASubSubjectTrialMarkEntry M INNER JOIN USASubSubjectTrialMarkEntryDet D ON M.SubSubjectTrialEntryId=D.SubSubjectTrialEntryId WHERE M.CourseSubSubjectTrialId=901 ORDER BY D.AdmissionNo", conSchool)
        Assert.Equal(2, marks.Rows.Count)
        Assert.Equal(8.5D, CDec(marks.Rows(0)("Mark")))
        Assert.Equal("A", CStr(marks.Rows(1)("Attendance")))
        Assert.True(IsDBNull(marks.Rows(1)("Mark")))
        Assert.Equal(5.5D, CDec(Exec("SELECT Mark FROM USASubSubjectToolMarkEntryDet WHERE CourseSubSubjectTrialToolId=902")))
        f = OpenSubSubjectToolMarkEntry()
        Assert.Equal(3D, CDec(f.dgvSubSubjectToolMarkEntry.Rows(2).Cells(5).Value))
        Assert.Equal("A", CStr(f.dgvSubSubjectToolMarkEntry.Rows(3).Cells(4).Value))
        f.Close()
    End Sub

    <Fact>
    Public Sub SubSubjectToolMarksAreExportedUnderTheirOwnTools()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        ToolCriteriaSubSubjectAndAttendanceTests.AddSubSubjects()
        AddSubSubjectTools()
        ' Anu has 5 in Written and no Oral mark.
        Dim f = OpenSubSubjectToolMarkEntry()
        ToolCriteriaSubSubjectAndAttendanceTests.Type(f.dgvSubSubjectToolMarkEntry, 2, 6, "5")
        f.btnSave.PerformClick()
        f.Close()
        ' As for a tool added after the marks were saved, Anu has no Oral row.
        Exec("DELETE FROM USASubSubjectToolMarkEntryDet WHERE CourseSubSubjectTrialToolId=901")
        f = OpenSubSubjectToolMarkEntry()
        ' The summary sheet is the workbook's second; Anu is on sheet row 6, Oral in D and Written in E.
        Dim sheet = ToolCriteriaSubSubjectAndAttendanceTests.ExportedSheet(f, f.btnExport, 2)
        Assert.True(sheet.Range("D6").Value Is Nothing, String.Join("|", Messages))
        Assert.Equal(5D, CDec(sheet.Range("E6").Value))
    End Sub

    ''' <summary>
    ''' Tool and criteria entry check a mark against its own tool's or criterion's maximum (each
    ''' screen's findGrandMarks), take the absent key (the tool screen's own handler), and refuse a teacher the marks once every tool of the trial is
    ''' finalised with its lock date passed (USAUserPowerFinalTool).
    ''' </summary>
    <Fact>
    Public Sub ToolAndCriteriaEntryRefuseAMarkAboveItsMaximumAndLockedTools()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        ToolCriteriaSubSubjectAndAttendanceTests.AddTools()
        ToolCriteriaSubSubjectAndAttendanceTests.AddCriteria()
        Dim tool = ToolCriteriaSubSubjectAndAttendanceTests.OpenToolMarkEntry()
        ToolCriteriaSubSubjectAndAttendanceTests.Type(tool.dgvToolMarkEntry, 2, 5, "11")
        Assert.Contains(Messages, Function(m) m = "Check Mark")
        Assert.True(String.IsNullOrEmpty(CStr(tool.dgvToolMarkEntry.Rows(2).Cells(5).Value)))
        tool.Close()
        Messages.Clear()
        Dim criteria = ToolCriteriaSubSubjectAndAttendanceTests.OpenCriteriaMarkEntry()
        ToolCriteriaSubSubjectAndAttendanceTests.Type(criteria.dgvCriteriaMarkEntry, 3, 4, "7")
        Assert.Contains(Messages, Function(m) m = "Check Mark")
        Assert.True(String.IsNullOrEmpty(CStr(criteria.dgvCriteriaMarkEntry.Rows(3).Cells(4).Value)))
        criteria.Close()

        ' A teacher allotted both tools of the subject; both were finalised and locked yesterday.
        gLoginUserPowerId = 2
        Exec("INSERT INTO USAUserPowerFinal (FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised, LockDate) VALUES (?,?,?,?,?,?)", 901, 901, 901, 901, "N", Date.Today.AddDays(-1))
        For Each t In {901, 902}
            Exec("INSERT INTO USAUserPower (PowerId, UserId, CourseSubjectId, DivisionId, ToolId) VALUES (?,?,?,?,?)", t, gLoginUserId, 901, 901, t)
            Exec("INSERT INTO USAUserPowerFinalTool (FinalToolId, FinalId, ToolId, Finalised, LockDate) VALUES (?,?,?,?,?)", t, 901, t, "Y", Date.Today.AddDays(-1))
        Next
        tool = ToolCriteriaSubSubjectAndAttendanceTests.OpenToolMarkEntry()
        Assert.Equal(1, Refusals())
        Assert.False(ShowsStudents(tool.dgvToolMarkEntry))
        tool.Close()
        criteria = ToolCriteriaSubSubjectAndAttendanceTests.OpenCriteriaMarkEntry()
        Assert.Equal(2, Refusals())
        Assert.False(ShowsStudents(criteria.dgvCriteriaMarkEntry))
        criteria.Close()

        ' To the administrator the screen is open, and takes the absent key: Biju is saved absent.
        gLoginUserPowerId = 1
        tool = ToolCriteriaSubSubjectAndAttendanceTests.OpenToolMarkEntry()
        ToolCriteriaSubSubjectAndAttendanceTests.Type(tool.dgvToolMarkEntry, 2, 5, "8") : ToolCriteriaSubSubjectAndAttendanceTests.Type(tool.dgvToolMarkEntry, 2, 6, "12")
        PressKey(tool.dgvToolMarkEntry, 3, 4, Keys.A)
        tool.btnSave.PerformClick()
        tool.Close()
        Assert.Equal("A", CStr(Exec("SELECT Attendance FROM USATrialMarkEntryDet WHERE AdmissionNo=9002")))
        Assert.True(IsDBNull(Exec("SELECT Mark FROM USATrialMarkEntryDet WHERE AdmissionNo=9002")))
    End Sub

    ''' <summary>
    ''' Sub-subject and sub-subject tool entry check a mark against the sub-subject's or its tool's
    ''' maximum in their own code, and refuse a teacher a sub-subject finalised with its lock date
    ''' passed (USAUserPowerFinalSubSubject).
    ''' </summary>
    <Fact>
    Public Sub SubSubjectEntryRefusesAMarkAboveItsMaximumAndALockedSubSubject()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        ToolCriteriaSubSubjectAndAttendanceTests.AddSubSubjects()
        AddSubSubjectTools()
        Dim subject = ToolCriteriaSubSubjectAndAttendanceTests.OpenSubSubjectMarkEntry(902)
        ToolCriteriaSubSubjectAndAttendanceTests.Type(subject.dgvTrialMarkEntry, 0, 5, "11")
        Assert.Contains(Messages, Function(m) m = "Check Mark")
        Assert.True(String.IsNullOrEmpty(CStr(subject.dgvTrialMarkEntry.Rows(0).Cells(5).Value)))
        subject.Close()
        Messages.Clear()
        Dim tool = OpenSubSubjectToolMarkEntry()
        ToolCriteriaSubSubjectAndAttendanceTests.Type(tool.dgvSubSubjectToolMarkEntry, 2, 5, "5")
        Assert.Contains(Messages, Function(m) m = "Check Mark")
        Assert.True(String.IsNullOrEmpty(CStr(tool.dgvSubSubjectToolMarkEntry.Rows(2).Cells(5).Value)))
        tool.Close()

        ' A teacher; sub-subject Grammar was finalised and locked yesterday.
        gLoginUserPowerId = 2
        Exec("INSERT INTO USAUserPowerFinal (FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised) VALUES (?,?,?,?,?)", 901, 901, 901, 901, "N")
        Exec("INSERT INTO USAUserPowerFinalSubSubject (FinalSubSubjectId, FinalId, SubSubjectId, Finalised, LockDate) VALUES (?,?,?,?,?)", 901, 901, 902, "Y", Date.Today.AddDays(-1))
        subject = ToolCriteriaSubSubjectAndAttendanceTests.OpenSubSubjectMarkEntry(902)
        Assert.Equal(1, Refusals())
        Assert.False(ShowsStudents(subject.dgvTrialMarkEntry))
        subject.Close()
        tool = OpenSubSubjectToolMarkEntry()
        Assert.Equal(2, Refusals())
        Assert.False(ShowsStudents(tool.dgvSubSubjectToolMarkEntry))
        tool.Close()
    End Sub
End Class
