Imports System.Reflection
Imports RALLEREL
Imports Xunit

''' <summary>
''' Mark entry jobs beyond the trial mark entry: tool and criteria marks, sub-subjects,
''' remarks, attendance, merges and conversions, each screen opened as its MainMenu handler opens
''' it and driven through its own buttons. Each test starts behind the licence check
''' (TestData.StartPatched) on the course settings of TrialMarkEntryTests.AddCourseSettings: one course and
''' division with students 9001 and 9002, a Part-1 subject 901 with assessment 901 whose trial 901
''' in term 901 has maximum mark 25.
''' </summary>
Public Class ToolCriteriaSubSubjectAndAttendanceTests
    ''' <summary>
    ''' All ids are 901, matching the rows TrialMarkEntryTests.AddCourseSettings makes.
    ''' </summary>
    Const Course As Integer = 901, Division As Integer = 901, CoursePart As Integer = 901
    Const CourseSubject As Integer = 901, CourseSubjectAssessment As Integer = 901
    Const Term As Integer = 901, Trial As Integer = 901, CourseSubjectTrial As Integer = 901

    ''' <summary>
    ''' Forwards to the shared chooser used by the trial mark entry tests.
    ''' </summary>
    Private Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        TrialMarkEntryTests.Choose(frm, cbo, value)
    End Sub

    ''' <summary>Two tools of trial 901: Oral (max 10) and Written (max 15).</summary>
    Friend Shared Sub AddTools()
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 901, "Oral")
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 902, "Written")
        ' Tool 901 (Oral, max 10) and tool 902 (Written, max 15) make up trial 901's maximum of
        ' 25. ToolOrder sets their order.
        Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder) VALUES (?,?,?,?,?)", 901, CourseSubjectTrial, 901, 10, 1)
        Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder) VALUES (?,?,?,?,?)", 902, CourseSubjectTrial, 902, 15, 2)
    End Sub

    ''' <summary>Types a value into a grid cell through its editing box and ends the edit.</summary>
    Friend Shared Sub Type(grid As DataGridView, row As Integer, col As Integer, text As String)
        ' The cell is made current first, because BeginEdit acts on the current cell.
        grid.CurrentCell = grid.Rows(row).Cells(col)
        ' BeginEdit(True) selects the cell's text, so the assigned text replaces it rather than
        ' adding to it.
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        ' EndEdit commits the value and raises the grid's end-of-edit events, as a user leaving
        ' the cell would.
        grid.EndEdit()
    End Sub

    Private Shared Function Saw(text As String) As Boolean
        ' True if any recorded message contains the text. Null entries are skipped.
        Return Messages.Any(Function(m) m IsNot Nothing AndAlso m.Contains(text))
    End Function

    Friend Shared Function OpenToolMarkEntry() As frmToolMarkEntry
        ' The default instance, as MainMenu opens it.
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmToolMarkEntry)
        ' Each combo is chosen in screen order, down to the trial, before View fills the grid.
        Choose(f, f.cboCourse, Course)
        Choose(f, f.cboDivision, Division)
        Choose(f, f.cboPart, CoursePart)
        Choose(f, f.cboSubject, CourseSubject)
        Choose(f, f.cboAssessment, CourseSubjectAssessment)
        Choose(f, f.cboTerm, Term)
        Choose(f, f.cboTrial, Trial)
        f.btnView.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub ToolMarksAreSavedWithTheirTotalAndFoundOnReopen()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        AddTools()
        Dim f = OpenToolMarkEntry()
        Dim g = f.dgvToolMarkEntry
        ' The students' rows are 2 and 3 of the 4. Columns 5 and 6 hold Oral and Written.
        Assert.Equal(4, g.Rows.Count)
        ' Anu: 8 + 12 = 20. Biju: 5 + 10.5 = 15.5.
        Type(g, 2, 5, "8") : Type(g, 2, 6, "12")
        Type(g, 3, 5, "5") : Type(g, 3, 6, "10.5")
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(Saw("Saved Successfully"), String.Join("|", Messages))
        Dim totals = getDataTable("SELECT D.AdmissionNo, D.Mark FROM USATrialMarkEntry M INNER JOIN USATrialMarkEntryDet D ON M.TrialEntryId=D.TrialEntryId WHERE M.CourseSubjectTrialId=901 ORDER BY D.AdmissionNo", conSchool)
        ' The trial mark is saved as the sum of the tool marks.
        Assert.Equal(20D, CDec(totals.Rows(0)("Mark")))
        Assert.Equal(15.5D, CDec(totals.Rows(1)("Mark")))
        ' 2 students × 2 tools = 4 tool rows.
        Assert.Equal(4, CInt(Exec("SELECT COUNT(*) FROM USAToolMarkEntryDet")))

        ' Reopening must show the saved Written mark of Anu.
        f = OpenToolMarkEntry()
        Assert.Equal("12", CStr(f.dgvToolMarkEntry.Rows(2).Cells(6).Value))
        f.Close()
    End Sub

    <Fact>
    Public Sub ToolMarkExportKeepsEachMarkUnderItsTool()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        AddTools()
        Dim f = OpenToolMarkEntry()
        ' Anu gets only her Written mark of 12, and her Oral cell stays empty.
        Type(f.dgvToolMarkEntry, 2, 6, "12")
        Type(f.dgvToolMarkEntry, 3, 5, "5") : Type(f.dgvToolMarkEntry, 3, 6, "10")
        f.btnSave.PerformClick()
        f.Close()
        ' Anu has no Oral row at all, only her Written mark.
        Exec("DELETE FROM USAToolMarkEntryDet WHERE CourseSubjectTrialToolId=901 AND Mark IS NULL")
        f = OpenToolMarkEntry()
        ' Sheet 2 of the exported workbook holds the tool marks.
        Dim sheet = ExportedSheet(f, f.btnExport, 2)
        ' Row 6 is Anu's: column D (Oral) must be empty, not shifted, and column E holds Written.
        Assert.Equal("Anu", CStr(sheet.Range("B6").Value))
        Assert.True(String.IsNullOrEmpty(CStr(sheet.Range("D6").Value)), String.Join("|", Messages))
        Assert.Equal(12D, CDec(sheet.Range("E6").Value))
        ' Row 7 is Biju's, with his Oral mark under D.
        Assert.Equal(5D, CDec(sheet.Range("D7").Value))
    End Sub

    ''' <summary>Criteria of tool Oral (901): Fluency (max 6) and Content (max 4).</summary>
    Friend Shared Sub AddCriteria()
        Exec("INSERT INTO USACriteriaMaster (CriteriaId, CriteriaName) VALUES (?,?)", 901, "Fluency")
        Exec("INSERT INTO USACriteriaMaster (CriteriaId, CriteriaName) VALUES (?,?)", 902, "Content")
        ' Fluency (6) and Content (4) add up to Oral's maximum of 10.
        Exec("INSERT INTO USACourseSubjectToolCriteria (CourseSubjectToolCriteriaId, CourseSubjectTrialToolId, CriteriaId, MaxMark, CriteriaOrder) VALUES (?,?,?,?,?)", 901, 901, 901, 6, 1)
        Exec("INSERT INTO USACourseSubjectToolCriteria (CourseSubjectToolCriteriaId, CourseSubjectTrialToolId, CriteriaId, MaxMark, CriteriaOrder) VALUES (?,?,?,?,?)", 902, 901, 902, 4, 2)
    End Sub

    Friend Shared Function OpenCriteriaMarkEntry() As frmCriteriaMarkEntry
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCriteriaMarkEntry)
        Choose(f, f.cboCourse, Course)
        Choose(f, f.cboDivision, Division)
        Choose(f, f.cboPart, CoursePart)
        Choose(f, f.cboSubject, CourseSubject)
        Choose(f, f.cboAssessment, CourseSubjectAssessment)
        Choose(f, f.cboTerm, Term)
        Choose(f, f.cboTrial, Trial)
        ' The criteria belong to the Oral tool (901), so the grid lists its criteria.
        Choose(f, f.cboTool, 901)
        f.btnView.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub CriteriaMarksAreSavedWithToolAndTrialTotals()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        AddTools()
        AddCriteria()
        Dim f = OpenCriteriaMarkEntry()
        Dim g = f.dgvCriteriaMarkEntry
        ' Students are rows 3 and 4. Columns 4 and 5 are the criteria, 6 the Oral total and 7 the
        ' Written tool.
        Type(g, 3, 4, "5") : Type(g, 3, 5, "3") : Type(g, 3, 7, "12")
        Type(g, 4, 4, "4") : Type(g, 4, 5, "2.5") : Type(g, 4, 7, "10")
        ' The Oral total is filled in as the criteria are typed: 5 + 3 = 8.
        Assert.Equal(8D, CDec(g.Rows(3).Cells(6).Value))
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(Saw("Saved Successfully"), String.Join("|", Messages))
        ' 2 students × 2 criteria = 4 criteria rows.
        Assert.Equal(4, CInt(Exec("SELECT COUNT(*) FROM USACriteriaMarkEntryDet")))
        ' Biju's Oral is 4 + 2.5 = 6.5, and his trial mark is 6.5 + 10 = 16.5.
        Assert.Equal(6.5D, CDec(Exec("SELECT T.Mark FROM USAToolMarkEntryDet T INNER JOIN USATrialMarkEntryDet D ON T.TrialEntryDetId=D.TrialEntryDetId WHERE D.AdmissionNo=9002 AND T.CourseSubjectTrialToolId=901")))
        Assert.Equal(16.5D, CDec(Exec("SELECT Mark FROM USATrialMarkEntryDet WHERE AdmissionNo=9002")))
        f = OpenCriteriaMarkEntry()
        ' Reopening shows Anu's saved Content mark.
        Assert.Equal(3D, CDec(f.dgvCriteriaMarkEntry.Rows(3).Cells(5).Value))
        f.Close()
    End Sub

    ''' <summary>Sub-subjects of trial 901: Grammar (902, max 10) and Poetry (903, max 15).</summary>
    Friend Shared Sub AddSubSubjects()
        ' Sub-subjects are subjects with status "S".
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 902, "Grammar", "GRM", "S")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 903, "Poetry", "POE", "S")
        ' Grammar (10) and Poetry (15) add up to trial 901's maximum of 25.
        Exec("INSERT INTO USACourseSubSubjectTrial (CourseSubSubjectTrialId, CourseSubjectTrialId, CourseSubjectId, SubjectId, MaxScore, SubSubjectOrder) VALUES (?,?,?,?,?,?)", 901, CourseSubjectTrial, CourseSubject, 902, 10, 1)
        Exec("INSERT INTO USACourseSubSubjectTrial (CourseSubSubjectTrialId, CourseSubjectTrialId, CourseSubjectId, SubjectId, MaxScore, SubSubjectOrder) VALUES (?,?,?,?,?,?)", 902, CourseSubjectTrial, CourseSubject, 903, 15, 2)
    End Sub

    Friend Shared Function OpenSubSubjectMarkEntry(subSubject As Integer) As frmSubSubjectMarkEntry
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmSubSubjectMarkEntry)
        Choose(f, f.cboCourse, Course)
        Choose(f, f.cboDivision, Division)
        Choose(f, f.cboPart, CoursePart)
        Choose(f, f.cboSubject, CourseSubject)
        ' The sub-subject combo is chosen by subject id. Choosing 902 (Grammar) works on course
        ' sub-subject trial 901.
        Choose(f, f.cboSubSubject, subSubject)
        Choose(f, f.cboAssessment, CourseSubjectAssessment)
        Choose(f, f.cboTerm, Term)
        Choose(f, f.cboTrial, Trial)
        f.btnView.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub SubSubjectMarksAreSavedAndFoundOnReopen()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        AddSubSubjects()
        Dim f = OpenSubSubjectMarkEntry(902)
        Dim g = f.dgvTrialMarkEntry
        ' Anu 8 and Biju 9.5 in Grammar, column 5 of rows 0 and 1.
        Type(g, 0, 5, "8") : Type(g, 1, 5, "9.5")
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(Saw("Saved Successfully"), String.Join("|", Messages))
        ' CourseSubSubjectTrialId 901 is Grammar's trial, filled through subject 902.
        Dim marks = getDataTable("SELECT D.AdmissionNo, D.Mark FROM USASubSubjectTrialMarkEntry M INNER JOIN USASubSubjectTrialMarkEntryDet D ON M.SubSubjectTrialEntryId=D.SubSubjectTrialEntryId WHERE M.CourseSubSubjectTrialId=901 ORDER BY D.AdmissionNo", conSchool)
        Assert.Equal(2, marks.Rows.Count)
        Assert.Equal(9.5D, CDec(marks.Rows(1)("Mark")))
        f = OpenSubSubjectMarkEntry(902)
        Assert.Equal(8D, CDec(f.dgvTrialMarkEntry.Rows(0).Cells(5).Value))
        f.Close()
    End Sub

    ''' <summary>Saved sub-subject marks: Anu 8 + 12, Biju absent in Grammar and 10 in Poetry.</summary>
    Private Shared Sub AddSubSubjectMarks()
        For Each cst In {901, 902}
            ' Each entry id equals its course sub-subject trial id (901 Grammar, 902 Poetry).
            Exec("INSERT INTO USASubSubjectTrialMarkEntry (SubSubjectTrialEntryId, CourseSubSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", cst, cst, CourseSubject, Term)
            ' Each entry is tied to division 901 and user 1, dated today.
            Exec("INSERT INTO USASubSubjectTrialEntryBy (SubSubjectTrialEntryById, SubSubjectTrialEntryId, DivisionId, UserId, EntryDate) VALUES (?,?,?,?,?)", cst, cst, Division, 1, Date.Today)
        Next
        Exec("INSERT INTO USASubSubjectTrialMarkEntryDet (SubSubjectTrialEntryDetId, SubSubjectTrialEntryId, AdmissionNo, Mark, Attendance) VALUES (?,?,?,?,?)", 1, 901, 9001, 8, "P")
        ' Biju is absent ("A") in Grammar with no mark.
        Exec("INSERT INTO USASubSubjectTrialMarkEntryDet (SubSubjectTrialEntryDetId, SubSubjectTrialEntryId, AdmissionNo, Mark, Attendance) VALUES (?,?,?,?,?)", 2, 901, 9002, DBNull.Value, "A")
        Exec("INSERT INTO USASubSubjectTrialMarkEntryDet (SubSubjectTrialEntryDetId, SubSubjectTrialEntryId, AdmissionNo, Mark, Attendance) VALUES (?,?,?,?,?)", 3, 902, 9001, 12, "P")
        Exec("INSERT INTO USASubSubjectTrialMarkEntryDet (SubSubjectTrialEntryDetId, SubSubjectTrialEntryId, AdmissionNo, Mark, Attendance) VALUES (?,?,?,?,?)", 4, 902, 9002, 10, "P")
    End Sub

    <Fact>
    Public Sub SubSubjectConversionWritesTheSumAsTheSubjectMark()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        AddSubSubjects()
        AddSubSubjectMarks()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmSubSubjectConversion)
        Choose(f, f.cboCourse, Course)
        Choose(f, f.cboDivision, Division)
        Choose(f, f.cboSubject, CourseSubject)
        ' The assessment type combo is given 901.
        Choose(f, f.cboAssessmentType, 901)
        Choose(f, f.cboTerm, Term)
        Choose(f, f.cboTrial, Trial)
        f.btnGenerate.PerformClick()
        f.Close()
        Assert.True(Saw("Generated successfully"), String.Join("|", Messages))
        Dim marks = getDataTable("SELECT D.AdmissionNo, D.Mark, D.Attendance FROM USATrialMarkEntry M INNER JOIN USATrialMarkEntryDet D ON M.TrialEntryId=D.TrialEntryId WHERE M.CourseSubjectTrialId=901 ORDER BY D.AdmissionNo", conSchool)
        Assert.Equal(2, marks.Rows.Count)
        ' Anu: 8 + 12 = 20. Biju: absent in Grammar, plus 10 in Poetry, gives 10.
        Assert.Equal(20D, CDec(marks.Rows(0)("Mark")))
        Assert.Equal(10D, CDec(marks.Rows(1)("Mark")))
    End Sub

    Private Shared Function OpenAttendance() As frmAttendance
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmAttendance)
        Choose(f, f.cboCourse, Course)
        Choose(f, f.cboDivision, Division)
        Choose(f, f.cboTerm, Term)
        ' The assessment combo is chosen with 901 before the trial, as on the screen.
        Choose(f, f.cboAssessment, 901)
        Choose(f, f.cboTrial, Trial)
        f.btnView.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub AttendanceIsSavedWithItsPercentageAndExported()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        Dim f = OpenAttendance()
        ' The maximum days are set before the days are typed. The percentages below are worked out
        ' against it.
        f.txtMaxMark.Text = "50"
        Dim g = f.dgvAttendance
        ' Anu: 45 of 50 = 90%. Biju: 40.5 of 50 = 81%.
        Type(g, 0, 4, "45") : Type(g, 1, 4, "40.5")
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(Saw("Saved Successfully"), String.Join("|", Messages))
        ' One master row with its details, ordered so Anu comes first.
        Dim rows = getDataTable("SELECT M.MaxDays, M.TrialId, D.AdmissionNo, D.NoofDays, D.AttPercentage FROM USAAttendanceMaster M INNER JOIN USAAttendanceDet D ON M.AttendanceId=D.AttendanceId ORDER BY D.AdmissionNo", conSchool)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal(50D, CDec(rows.Rows(0)("MaxDays")))
        Assert.Equal(90D, CDec(rows.Rows(0)("AttPercentage")))
        Assert.Equal(40.5D, CDec(rows.Rows(1)("NoofDays")))
        Assert.Equal(81D, CDec(rows.Rows(1)("AttPercentage")))

        ' Export: the sheet goes to prnDir's Temp.xlsx; the dialog asking where else to save it is cancelled.
        f = OpenAttendance()
        ' Sheet 1 holds attendance. Row 12 is Anu's and row 13 Biju's.
        Dim sheet = ExportedSheet(f, f.btnExport, 1)
        Assert.Equal("Anu", CStr(sheet.Range("B12").Value))
        Assert.Equal(90D, CDec(sheet.Range("D12").Value))
        Assert.Equal(40.5D, CDec(sheet.Range("C13").Value))
    End Sub

    <Fact>
    Public Sub AttendanceDeleteAfterChangingTheSelectionKeepsTheViewedAttendance()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        ' Attendance already saved for division 901, trial 901: Anu 45 of 50.
        Exec("INSERT INTO USAAttendanceMaster (AttendanceId, DivisionId, MaxDays, TermId, TrialId) VALUES (?,?,?,?,?)", 1, Division, 50, Term, Trial)
        Exec("INSERT INTO USAAttendanceDet (AttendanceDetId, AttendanceId, AdmissionNo, NoofDays, AttPercentage) VALUES (?,?,?,?,?)", 1, 1, 9001, 45, 90)
        Dim f = OpenAttendance()
        ' After View, the assessment is changed to -9999, so the selection no longer matches the
        ' viewed attendance.
        Choose(f, f.cboAssessment, -9999)
        ' Delete must refuse rather than remove the viewed rows.
        f.btnDelete.PerformClick()
        f.Close()
        Assert.True(Saw("No data is saved to delete"), String.Join("|", Messages))
        ' Anu's saved attendance row is still there.
        Assert.Equal(1, CInt(Exec("SELECT COUNT(*) FROM USAAttendanceDet WHERE AttendanceId=1")))
    End Sub

    <Fact>
    Public Sub StudentAttendanceIsImportedFromTheDailyRegister()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        ' Four school days; Anu is absent on the first forenoon, Biju on no session.
        For d = 1 To 4
            Exec("INSERT INTO StudentAttendanceMaster (AttendanceId, DivisionId, AttDate) VALUES (?,?,?)", d, Division, New Date(2019, 7, d))
        Next
        ' The only detail row is Anu's absence on the forenoon of day 1. Biju has no detail rows.
        Exec("INSERT INTO StudentAttendanceDetails (AttendanceId, AdmissionNo, ForNoon, AfterNoon) VALUES (?,?,?,?)", 1, 9001, "A", "P")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmImportStudentAttendance)
        Choose(f, f.cboCourse, Course)
        Choose(f, f.cboDivision, Division)
        Choose(f, f.cboTerm, Term)
        Choose(f, f.cboAssessment, 901)
        Choose(f, f.cboTrial, Trial)
        ' The range from 30 June to 31 July holds all four days.
        f.dtpStart.Value = New Date(2019, 6, 30)
        f.dtpEnd.Value = New Date(2019, 7, 31)
        f.btnImport.PerformClick()
        f.Close()
        Assert.True(Saw("Imported Successfully"), String.Join("|", Messages))
        Dim rows = getDataTable("SELECT M.MaxDays, D.AdmissionNo, D.NoofDays, D.AttPercentage FROM USAAttendanceMaster M INNER JOIN USAAttendanceDet D ON M.AttendanceId=D.AttendanceId WHERE M.TrialId=901 ORDER BY D.AdmissionNo", conSchool)
        Assert.Equal(2, rows.Rows.Count)
        ' 4 days counted. Anu's lost forenoon counts as half a day: 3.5 of 4 = 87.5%, saved as 88.
        Assert.Equal(4D, CDec(rows.Rows(0)("MaxDays")))
        Assert.Equal(3.5D, CDec(rows.Rows(0)("NoofDays")))
        Assert.Equal(88D, CDec(rows.Rows(0)("AttPercentage")))
        ' Biju, with no absences recorded, has 100%.
        Assert.Equal(100D, CDec(rows.Rows(1)("AttPercentage")))
    End Sub

    <Fact>
    Public Sub StudentAttendanceImportReadsTheRangeDayFirst()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        For d = 1 To 4
            Exec("INSERT INTO StudentAttendanceMaster (AttendanceId, DivisionId, AttDate) VALUES (?,?,?)", d, Division, New Date(2019, 7, d))
        Next
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' en-GB writes dates day first. The previous culture is kept so it can be restored.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmImportStudentAttendance)
            Choose(f, f.cboCourse, Course)
            Choose(f, f.cboDivision, Division)
            Choose(f, f.cboTerm, Term)
            Choose(f, f.cboAssessment, 901)
            Choose(f, f.cboTrial, Trial)
            ' The range is 2 to 3 July, which holds 2 of the 4 days.
            f.dtpStart.Value = New Date(2019, 7, 2)
            f.dtpEnd.Value = New Date(2019, 7, 3)
            f.btnImport.PerformClick()
            f.Close()
        Finally
            ' Restored in Finally, so a failed import does not leave the culture changed.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.True(Saw("Imported Successfully"), String.Join("|", Messages))
        ' Only days 2 and 3 are counted, so MaxDays is 2.
        Assert.Equal(2D, CDec(Exec("SELECT MaxDays FROM USAAttendanceMaster WHERE TrialId=901")))
    End Sub

    ''' <summary>Exports the screen's marks (the dialog asking where else to save cancelled), closes it and opens the given sheet of prnDir's Temp.xlsx.</summary>
    Friend Shared Function ExportedSheet(ByVal f As Form, ByVal btnExport As Button, ByVal sheetNo As Integer) As Microsoft.Office.Interop.Excel.Worksheet
        ' The canceller runs only while the export click lasts.
        Using New DialogCanceller()
            btnExport.PerformClick()
        End Using
        ' The screen is closed before its sheet is opened.
        f.Close()
        ' Mono's File.Exists takes no "\", so the stand-in is given the path with "/".
        Return New Microsoft.Office.Interop.Excel.Application().Workbooks.Open((prnDir & "Temp.xlsx").Replace("\"c, "/"c)).Worksheets(sheetNo)
    End Function

    ''' <summary>Cancels the file dialogs (save/open) a screen shows while it lives.</summary>
    Friend Class DialogCanceller
        Implements IDisposable
        ''' <summary>
        ''' Enabled on construction, so it is already ticking when the Using block starts.
        ''' </summary>
        Private WithEvents tmr As New Timer With {.Interval = 100, .Enabled = True}
        Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
            For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                ' Only forms from the WinForms assembly itself are cancelled, which excludes the
                ' program's screens. Message boxes are left to the TestData timer.
                If frm.GetType().Assembly Is GetType(Form).Assembly AndAlso frm.GetType().Name <> "MessageBoxForm" Then frm.DialogResult = DialogResult.Cancel
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stops the ticking, so later dialogs are no longer cancelled.
            tmr.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' A second assessment of subject 901 that does not count for promotion (902, "PT") with trials
    ''' PT1 (902) and PT2 (903) of maximum 50 in term 901.
    ''' </summary>
    Private Shared Sub AddPeriodicTests()
        Exec("INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (?,?,?,?)", 902, "Periodic Test", "PT", "I")
        ' Assessment 902 (ConsiderPromotion "N") is the merge source. Assessment 901 stays the
        ' promotion target.
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 902, CourseSubject, 902, 100, 2, "N")
        For Each t In {902, 903}
            Exec("INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (?,?,?)", t, "PT" & (t - 901), 902)
            ' Trials 902 and 903 are named PT1 and PT2 (order 1 and 2), each with a maximum of 50
            ' in term 901.
            Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", t, 902, Term, t, t - 901, 50)
        Next
    End Sub

    ''' <summary>Saved trial marks of one course subject trial for students 9001 and 9002, in division 901.</summary>
    Private Shared Sub AddTrialMarks(courseSubjectTrialId As Integer, mark9001 As Object, mark9002 As Object)
        ' The entry id equals the course subject trial id, so each trial's marks sit under their
        ' own entry.
        Dim entry = courseSubjectTrialId
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", entry, courseSubjectTrialId, CourseSubject, Term)
        Exec("INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate) VALUES (?,?,?,?,?)", entry, entry, Division, 1, Date.Today)
        Dim i = 0
        For Each m In {mark9001, mark9002}
            ' Detail ids are entry × 10 + i: for trial 902, 9020 is 9001's and 9021 is 9002's. A
            ' DBNull mark is saved as absent ("A"), any other as present ("P").
            Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (?,?,?,?,?)", entry * 10 + i, entry, 9001 + i, m, If(IsDBNull(m), "A", "P"))
            i += 1
        Next
    End Sub

    Private Shared Function TrialMarks(courseSubjectTrialId As Integer) As DataTable
        ' Marks of one course subject trial, ordered so 9001 comes first.
        Return getDataTable("SELECT D.AdmissionNo, D.Mark, D.Attendance FROM USATrialMarkEntry M INNER JOIN USATrialMarkEntryDet D ON M.TrialEntryId=D.TrialEntryId WHERE M.CourseSubjectTrialId=" & courseSubjectTrialId & " ORDER BY D.AdmissionNo", conSchool)
    End Function

    <Fact>
    Public Sub TrialMergeWritesTheBestOfTheTrialsScaledToTheTarget()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        AddPeriodicTests()
        ' PT1: Anu 40, Biju 20. PT2: Anu 30, Biju 50, all out of 50.
        AddTrialMarks(902, 40, 20)
        AddTrialMarks(903, 30, 50)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmAssessmentTrialMerge)
        Choose(f, f.cboCourse, Course)
        Choose(f, f.cboDivison, Division)
        Choose(f, f.cboTerm, Term)
        Choose(f, f.cboSubject, CourseSubject)
        Choose(f, f.cboAssessment, 902)
        ' Every trial in the list is ticked, so both PT1 and PT2 are merged.
        For i = 0 To f.chklbTrial.Items.Count - 1 : f.chklbTrial.SetItemChecked(i, True) : Next
        ' The target is assessment 901's trial 901, whose maximum is 25.
        Choose(f, f.cboAssessPromo, 901)
        Choose(f, f.cboTrial, Trial)
        f.rbBest.Checked = True
        f.btnGenerate.PerformClick()
        f.Close()
        Assert.True(Saw("Saved Successfully"), String.Join("|", Messages))
        Dim marks = TrialMarks(CourseSubjectTrial)
        Assert.Equal(2, marks.Rows.Count)
        ' Best taken, then scaled to 25: Anu 40/50 gives 20, Biju 50/50 gives 25.
        Assert.Equal(20D, CDec(marks.Rows(0)("Mark")))
        Assert.Equal(25D, CDec(marks.Rows(1)("Mark")))
    End Sub

    <Fact>
    Public Sub ToolMergeWritesTheBestToolMarkToTheTargetTool()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        AddTools()
        AddPeriodicTests()
        ' Oral (tool 901, max 10) in both periodic tests: Anu 8 and 6, Biju 4 and 10.
        Dim toolMarks = {New Integer() {8, 4}, New Integer() {6, 10}}
        For Each t In {902, 903}
            ' Each periodic trial gets its own Oral tool row, id t + 1 (903 and 904).
            Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder) VALUES (?,?,?,?,?)", t + 1, t, 901, 10, 1)
            ' The tool marks are also saved as the trial marks.
            AddTrialMarks(t, toolMarks(t - 902)(0), toolMarks(t - 902)(1))
            For i = 0 To 1
                ' Each tool detail uses the same id as its trial detail, t × 10 + i, so it joins
                ' to the right student.
                Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark) VALUES (?,?,?,?)", t * 10 + i, t * 10 + i, t + 1, toolMarks(t - 902)(i))
            Next
        Next
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmAssessmentToolMerge)
        Choose(f, f.cboCourse, Course)
        Choose(f, f.cboDivison, Division)
        Choose(f, f.cboTerm, Term)
        Choose(f, f.cboSubject, CourseSubject)
        Choose(f, f.cboAssessment, 902)
        ' The Oral tool (901) is both the source and the target tool.
        Choose(f, f.cboTool, 901)
        For i = 0 To f.chklbTrial.Items.Count - 1 : f.chklbTrial.SetItemChecked(i, True) : Next
        Choose(f, f.cboAssessPromo, 901)
        Choose(f, f.cboTrial, Trial)
        f.rbBest.Checked = True
        f.btnGenerate.PerformClick()
        f.Close()
        Assert.True(Saw("Saved Successfully"), String.Join("|", Messages))
        Dim marks = getDataTable("SELECT D.AdmissionNo, T.Mark FROM USATrialMarkEntryDet D INNER JOIN USAToolMarkEntryDet T ON D.TrialEntryDetId=T.TrialEntryDetId WHERE T.CourseSubjectTrialToolId=901 ORDER BY D.AdmissionNo", conSchool)
        Assert.Equal(2, marks.Rows.Count)
        ' Best Oral: Anu max(8, 6) = 8, Biju max(4, 10) = 10. The target tool's maximum is also
        ' 10.
        Assert.Equal(8D, CDec(marks.Rows(0)("Mark")))
        Assert.Equal(10D, CDec(marks.Rows(1)("Mark")))
    End Sub

    <Fact>
    Public Sub PeriodicConversionWritesTheBestTestConvertedToItsScore()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        AddPeriodicTests()
        AddTrialMarks(902, 40, 20)
        AddTrialMarks(903, 30, 50)
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (?,?,?)", 901, "High School", 1)
        Exec("UPDATE Courses SET SectionID=? WHERE CourseID=?", 901, Course)
        ' Periodic assessment 1 of term 901: the best of PT1 and PT2, converted to a score of 10.
        Exec("INSERT INTO USAPeriodicAssessment (PeriodicAssessmentId, PeriodicAssessment, PromotionBased) VALUES (?,?,?)", 901, "Periodic 1", "N")
        ' Periodic assessment 1 of term 901 is taken from assessment 902.
        Exec("INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (?,?,?,?,?,?)", 901, Course, Term, 901, 1, 902)
        For Each t In {902, 903}
            ' Each PT converts to a score of 10 with convert function "B".
            Exec("INSERT INTO USACoursePeriodicAssessmentDet (CoursePeriodicDetId, CoursePeriodicId, TrialId, ConvertScore, ConvertFunction) VALUES (?,?,?,?,?)", t, 901, t, 10, "B")
        Next
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmPeriodicalAssessmentConversion)
        Choose(f, f.cboSection, 901)
        Choose(f, f.CboCourse, Course)
        Choose(f, f.cboTerm, Term)
        Choose(f, f.cboPeriodicaAssessment, 901)
        Choose(f, f.cboSubject, CourseSubject)
        f.btnGenerate.PerformClick()
        f.Close()
        Assert.True(Saw("Generated Successfully"), String.Join("|", Messages))
        ' Rows of periodic assessment 901 and assessment 902, ordered so Anu comes first.
        Dim marks = getDataTable("SELECT M.AdmissionNo, D.Mark, D.MaxMark, D.MarkInPer FROM (USAPeriodicAssessmentFinal F INNER JOIN USAPeriodicAssessmentFinalMark M ON F.PAFinalId=M.PAFinalId) INNER JOIN USAPeriodicAssessmentFinalMarkDet D ON M.PAFinalMarkId=D.PAFinalMarkId WHERE F.PeriodicAssessmentId=901 AND D.AssessmentId=902 ORDER BY M.AdmissionNo", conSchool)
        Assert.Equal(2, marks.Rows.Count)
        ' Anu's best is 40 of 50, converted to 8 of 10 (80%). Biju's is 50 of 50, giving 10.
        Assert.Equal(8D, CDec(marks.Rows(0)("Mark")))
        Assert.Equal(80D, CDec(marks.Rows(0)("MarkInPer")))
        Assert.Equal(10D, CDec(marks.Rows(1)("Mark")))
    End Sub
End Class
