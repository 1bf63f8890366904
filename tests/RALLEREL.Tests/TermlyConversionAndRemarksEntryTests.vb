Imports System.Windows.Forms
Imports RALLEREL
Imports Xunit

''' <summary>
''' Mark entry jobs: termly conversion (frmFinalAssessment), remarks entry with its mark
''' details and the mark description dialog, through each screen's own buttons. The course
''' settings are those of TrialMarkEntryTests.AddCourseSettings (course 901, trial 901 of term 901).
''' </summary>
Public Class TermlyConversionAndRemarksEntryTests
    Implements IDisposable

    ''' <summary>Answers the student picker (frmSelectPanel1) by ticking every student.</summary>
    Private dialogs As CardDialogs

    ''' <summary>
    ''' Stops the dialog answerer after each test. It is Nothing in tests that never create one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If dialogs IsNot Nothing Then dialogs.Dispose()
    End Sub
    ''' <summary>
    ''' Forwards to the shared combo chooser, so these tests pick values the same way the trial mark
    ''' entry tests do.
    ''' </summary>
    Private Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        TrialMarkEntryTests.Choose(frm, cbo, value)
    End Sub

    ''' <summary>Trial marks of the two students of course 901 for trial 901 (max. mark 25).</summary>
    Private Shared Sub AddTrialMarks(ByVal mark1 As Decimal, ByVal mark2 As Decimal)
        ' One entry header for trial 901 of subject 901 in term 901. Both students' marks hang
        ' from it.
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (901, 901, 901, 901)")
        ' Marks are bound to the ? in order. Both students are marked present ('P').
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (9011, 901, 9001, ?, 'P')", mark1)
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (9012, 901, 9002, ?, 'P')", mark2)
    End Sub

    ''' <summary>Course 901 in section 901, a termly conversion setting of trial 901 and its trial marks, then Generate.</summary>
    Private Shared Sub GenerateTermlyConversion()
        ' frmFinalAssessment is driven by section first, so the course needs a section to appear.
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (901, 'Primary', 1)")
        TrialMarkEntryTests.AddCourseSettings()
        ' Puts course 901 under section 901 and sets ConfirmCourse the same way
        ' OneStudentPerDivision does.
        Exec("UPDATE Courses SET SectionID=901, ConfirmCourse='I' WHERE CourseID=901")
        ' The termly conversion of assessment 901 in term 901 takes an average ('A'), not a direct
        ' sum ('N').
        Exec("INSERT INTO USACourseFinalSetting (FinalSettingId, CourseSubjectAssessmentId, TermId, AvgBestSum, IsDirectSum) VALUES (901, 901, 901, 'A', 'N')")
        ' Trial 901 is the one trial the setting converts.
        Exec("INSERT INTO USACourseFinalSettingDet (FinalSettingDetId, FinalSettingId, TrialId) VALUES (901, 901, 901)")
        AddTrialMarks(20, 10)
        ' A new instance, not the default one, opened inside MainMenu.
        Dim f = Open(New frmFinalAssessment)
        ' Chosen in screen order: section, course, term, subject. Each choice narrows the next
        ' combo to data of the earlier ones.
        Choose(f, f.cboSection, 901)
        Choose(f, f.CboCourse, 901)
        Choose(f, f.cboTerm, 901)
        Choose(f, f.cboSubject, 901)
        ' Generate writes the term figures; its result message is recorded in Messages.
        f.btnGenerate.PerformClick()
        f.Close()
    End Sub

    <Fact>
    Public Sub TermlyConversion_GenerateWritesTheTermFigures()
        StartPatched()
        GenerateTermlyConversion()
        ' On failure, every recorded message is shown to explain why.
        Assert.True(Messages.Any(Function(m) m IsNot Nothing AndAlso m.Contains("Generated Successfully")), String.Join(" | ", Messages))
        ' Joins each student's overall row to its Term-901 term row and assessment row. Ordering
        ' by admission number puts 9001 (20 of 25) first.
        Dim dt = getDataTable("SELECT USACourseFinalOverAll.AdmissionNo, USACourseFinalTerm.TermMark, USACourseFinalTerm.TermMaxMark, USACourseFinalAssessment.Mark FROM (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId WHERE USACourseFinalTerm.TermId=901 ORDER BY USACourseFinalOverAll.AdmissionNo", conSchool)
        ' One row per student.
        Assert.Equal(2, dt.Rows.Count)
        ' 20 and 10 of 25, at weightage 100: 80 and 40 of 100.
        Assert.Equal(80D, CDec(dt.Rows(0)("Mark")))
        Assert.Equal(40D, CDec(dt.Rows(1)("Mark")))
        ' The term maximum after scaling to weightage 100.
        Assert.Equal(100D, CDec(dt.Rows(0)("TermMaxMark")))
    End Sub

    ''' <summary>Term remarks (category 3) for the one student of division 901, from the remark list.</summary>
    Private Shared Function OpenRemarks() As frmRemarksEntry
        ' A new remarks screen each time, so the second call in a test rereads saved remarks.
        Dim f = Open(New frmRemarksEntry)
        ' The category combo holds the enum's integer value.
        Choose(f, f.cboCategory, CInt(genumRemarksCategory.RmCatTerm))
        Choose(f, f.cboCourse, 901)
        Choose(f, f.cboDivision, 901)
        Choose(f, f.cboTerm, 901)
        ' The picker opened here is ticked by dialogs. In the tests below, division 901 holds Anu
        ' alone.
        f.btnSelStudents.PerformClick()
        ' View loads the grid and the saved remark text for the chosen student.
        f.btnView.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub RemarksEntry_RemarksAreSavedAndFoundAgainWithTheMarkDetails()
        StartPatched()
        ' Term 901 now has converted marks, which the mark-details link shows at the end.
        GenerateTermlyConversion()
        ' Clears Generate's messages, so the failure texts below hold only this screen's messages.
        Messages.Clear()
        ' Biju moves to a new division 902, leaving Anu alone in division 901.
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (902, 901, 'B', 2)")
        Exec("UPDATE Students SET DivisionID=902 WHERE AdmissionNo=9002")
        ' A term-category remark, so it is listed in the remark picker for category 3.
        Exec("INSERT INTO USARemarks (RemarksId, Remarks, CategoryId) VALUES (901, 'Good work', ?)", CInt(genumRemarksCategory.RmCatTerm))
        dialogs = New CardDialogs()
        Dim f = OpenRemarks()
        Assert.Equal("Anu", f.txtStudent.Text)
        ' The remark is picked from the list under the grid's first remark cell.
        f.dgvCoursePeriodicAssessment.CurrentCell = f.dgvCoursePeriodicAssessment.Rows(0).Cells(4)
        ' The remark list is made visible before its cell is set and its double-click handler is
        ' called.
        f.dgvRemarks.Visible = True
        f.dgvRemarks.CurrentCell = f.dgvRemarks.Rows(0).Cells(1)
        ' Calls the private double-click handler directly for column 1 of row 0, as a user's
        ' double-click would.
        GetType(frmRemarksEntry).GetMethod("dgvRemarks_CellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.dgvRemarks, New DataGridViewCellEventArgs(1, 0)})
        ' The remark text is then edited by hand. The saved remark id must still be 901, as the
        ' count below checks.
        f.txtRemarks.Text = "Good work."
        f.btnSave.PerformClick()
        f.Close()
        ' Exactly one detail row links remark 901 to Anu for term 901.
        Assert.True(1 = CInt(Exec("SELECT COUNT(*) FROM USATrialRemarksEntry INNER JOIN USATrialRemarksEntryDet ON USATrialRemarksEntry.RemarksEntryId = USATrialRemarksEntryDet.RemarksEntryId WHERE AdmissionNo=9001 AND TermId=901 AND RemarksId=901")), String.Join(" | ", Messages))

        f = OpenRemarks()
        ' On reopening, the grid shows the picked remark by name.
        Assert.Equal("Good work", CStr(f.dgvCoursePeriodicAssessment.Rows(0).Cells(4).Value))
        ' Contains, not Equal: the saved text is "Good work." while the picked remark is "Good
        ' work".
        Assert.Contains("Good work", f.txtRemarks.Text)
        ' The link opens the student's marks of the term.
        Assert.True(f.linklblShowMarks.Visible)
        ' Calls the private link handler with event arguments that carry no link.
        GetType(frmRemarksEntry).GetMethod("linklblShowMarks_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.linklblShowMarks, New LinkLabelLinkClickedEventArgs(Nothing)})
        ' The details screen is the default instance, so its visibility is read from My.Forms.
        Assert.True(Global.RALLEREL.My.MyProject.Forms.frmRemarksEntryMarkDetails.Visible, String.Join(" | ", Messages))
        f.Close()
    End Sub

    ''' <summary>Course 901 with division 902 holding Biju alone, so each division's picker selects one student.</summary>
    Private Shared Sub OneStudentPerDivision()
        TrialMarkEntryTests.AddCourseSettings()
        Exec("UPDATE Courses SET ConfirmCourse='I' WHERE CourseID=901")
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (902, 901, 'B', 2)")
        Exec("UPDATE Students SET DivisionID=902 WHERE AdmissionNo=9002")
    End Sub

    <Fact>
    Public Sub RemarksEntry_AnotherStudentSavedAfterAViewKeepsTheViewedStudentsRemarks()
        StartPatched()
        ' No section or termly conversion is needed here; only the divisions matter.
        OneStudentPerDivision()
        ' Anu's saved term remark, found by View below.
        Exec("INSERT INTO USATrialRemarksEntry (RemarksEntryId, AdmissionNo, TrialRemarks, CategoryId, TermId) VALUES (901, 9001, 'Good work.', ?, 901)", CInt(genumRemarksCategory.RmCatTerm))
        dialogs = New CardDialogs()
        Dim f = OpenRemarks()
        Assert.Equal("Good work.", f.txtRemarks.Text)
        ' Biju is picked from the other division and given his own remark without a View.
        Choose(f, f.cboDivision, 902)
        ' The picker now selects Biju from division 902, without a View that would load his
        ' remarks.
        f.btnSelStudents.PerformClick()
        f.txtRemarks.Text = "Neat."
        f.btnSave.PerformClick()
        f.Close()
        ' Anu's remark must be unchanged, and Biju's must be saved under his own admission number.
        Assert.Equal("Good work.", CStr(Exec("SELECT TrialRemarks FROM USATrialRemarksEntry WHERE AdmissionNo=9001")))
        Assert.Equal("Neat.", CStr(Exec("SELECT TrialRemarks FROM USATrialRemarksEntry WHERE AdmissionNo=9002")))
    End Sub

    ''' <summary>The trial mark details of Anu's single-student trial remarks view, through the link.</summary>
    Private Shared Function TrialMarkDetails(ByVal f As frmRemarksEntry) As DataGridView
        ' Calls the link handler and returns the default details screen's grid. A second call
        ' refreshes the same grid.
        GetType(frmRemarksEntry).GetMethod("linklblShowMarks_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.linklblShowMarks, New LinkLabelLinkClickedEventArgs(Nothing)})
        Return Global.RALLEREL.My.MyProject.Forms.frmRemarksEntryMarkDetails.dgvRemarksMarkDetails
    End Function

    <Fact>
    Public Sub RemarksEntry_TrialMarkDetailsShowAMarkLeftBlankAndAnEnteredMark()
        StartPatched()
        OneStudentPerDivision()
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (901, 901, 901, 901)")
        ' Anu is present but has no mark (NULL).
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (9011, 901, 9001, NULL, 'P')")
        dialogs = New CardDialogs()
        Dim f = Open(New frmRemarksEntry)
        ' The trial category needs a trial as well as a term, so cboTrial is chosen too.
        Choose(f, f.cboCategory, CInt(genumRemarksCategory.RmCatTrial))
        Choose(f, f.cboCourse, 901)
        Choose(f, f.cboDivision, 901)
        Choose(f, f.cboTerm, 901)
        Choose(f, f.cboTrial, 901)
        f.btnSelStudents.PerformClick()
        f.btnView.PerformClick()
        Dim g = TrialMarkDetails(f)
        ' Row 0 is the trial's row and row 1 is the Total row.
        Assert.True(g.Rows.Count > 1 AndAlso "Total" = CStr(g.Rows(1).Cells(0).Value), String.Join(" | ", Messages))
        ' A NULL mark shows as an empty cell, not as 0.
        Assert.Equal("", CStr(g.Rows(0).Cells(1).Value))
        ' The mark is changed while the screen stays open. Clicking the link again must reread it.
        Exec("UPDATE USATrialMarkEntryDet SET Mark=20 WHERE TrialEntryDetId=9011")
        g = TrialMarkDetails(f)
        ' The mark is shown over the trial's maximum: 20 of 25.
        Assert.True("20/25" = CStr(g.Rows(0).Cells(1).Value), String.Join(" | ", Messages))
        f.Close()
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so assigning a Timer hooks descTimer_Tick to it.
    ''' </summary>
    Private WithEvents descTimer As Timer

    ''' <summary>Answers the mark description dialog with a remark and OK.</summary>
    Private Sub descTimer_Tick(sender As Object, e As EventArgs) Handles descTimer.Tick
        ' ToList takes a copy, because clicking OK can close the dialog while the list is being
        ' walked.
        For Each d In Application.OpenForms.OfType(Of frmTrialMarkEntryDescription)().ToList()
            ' Only a dialog actually on screen is answered.
            If d.Visible Then
                d.txtDescription.Text = "Needs practice"
                d.btnOK.PerformClick()
            End If
        Next
    End Sub

    <Fact>
    Public Sub MarkDescription_IsSavedWithTheTrialMark()
        StartPatched()
        TrialMarkEntryTests.AddCourseSettings()
        ' Part-1 marks carry no description; the subject is moved to Part-2 (grade points up to 2).
        Exec("UPDATE USACoursePart SET PartId=? WHERE CoursePartId=901", CInt(gcnstPart2Id))
        ' Opened with Show, not through Open, so this screen has no MDI parent.
        Dim frm As New frmTrialMarkEntry
        frm.Show()
        ' Course, division, part, subject, assessment, term and trial are chosen in the screen's
        ' order before View.
        Choose(frm, frm.cboCourse, 901)
        Choose(frm, frm.cboDivision, 901)
        Choose(frm, frm.cboPart, 901)
        Choose(frm, frm.cboSubject, 901)
        Choose(frm, frm.cboAssessment, 901)
        Choose(frm, frm.cboTerm, 901)
        Choose(frm, frm.cboTrial, 901)
        frm.btnView.PerformClick()
        With frm.dgvTrialMarkEntry
            ' Column 5 of row 0 is Anu's mark. 2 is the highest grade point the comment above
            ' allows.
            .CurrentCell = .Rows(0).Cells(5)
            .BeginEdit(True)
            ' The edit starts as a TextBox, so its text is typed in directly.
            CType(.EditingControl, TextBox).Text = "2"
            .EndEdit()
        End With
        ' The dialog opened by the handler below is modal. This timer runs on the test's thread
        ' inside the dialog's loop, so it must be started before the call.
        descTimer = New Timer With {.Interval = 100}
        descTimer.Start()
        ' A content click on column 9 of row 0 opens the description dialog for Anu's mark.
        GetType(frmTrialMarkEntry).GetMethod("dgvTrialMarkEntry_CellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {frm.dgvTrialMarkEntry, New DataGridViewCellEventArgs(9, 0)})
        ' The dialog has closed once the handler returns, so the timer can go.
        descTimer.Dispose()
        frm.btnSave.PerformClick()
        frm.Close()
        ' Reads the description back from the saved mark row.
        Dim saved = Exec("SELECT Description FROM USATrialMarkEntryDet WHERE AdmissionNo=9001")
        Assert.True("Needs practice" = CStr(saved), String.Join(" | ", Messages) & " / " & CStr(saved))
    End Sub
End Class
