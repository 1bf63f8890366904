Imports RALLEREL
Imports Xunit

''' <summary>
''' Course settings of tools, criteria, sub-subjects, promotion and termly conversion
''' settings, optional subjects and orders, through each form's own buttons behind the licence
''' check. The course chain is CourseSettingsTests.AddSettings (course 1, subject 801, assessment
''' type 801, term 801, assessment 801 of max. mark 25).
''' </summary>
Public Class CourseToolsPromotionAndOrderSettingsTests
    Implements IDisposable

    ''' <summary>Answers the student picker (frmSelectPanel1) by ticking every student.</summary>
    Private dialogs As CardDialogs

    ''' <summary>
    ''' xUnit makes a new instance of this class for each fact and disposes it afterwards. Only the
    ''' optional-subject change fact sets dialogs, so it is Nothing in every other fact, and the
    ''' check lets Dispose pass there without failing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If dialogs IsNot Nothing Then dialogs.Dispose()
    End Sub

    ''' <summary>
    ''' Every combo box in this class is set by id through CourseSettingsTests.PickValue, the same
    ''' way the course settings facts set theirs. The ids come from the chain AddSettings builds:
    ''' section 1, course 1 and the 801 rows.
    ''' </summary>
    Private Shared Sub Pick(ByVal cbo As ComboBox, ByVal id As Long)
        CourseSettingsTests.PickValue(cbo, id)
    End Sub

    ''' <summary>
    ''' Joins every recorded message with " | " into the failure text of an assertion, so a refusal
    ''' or error box shows up when a check fails instead of a bare False. With no messages it gives
    ''' an empty string.
    ''' </summary>
    Private Shared Function All() As String
        Return String.Join(" | ", Messages)
    End Function

    ''' <summary>
    ''' Each call runs one COUNT(*) query through MastersTests.Count. The facts compare the result
    ''' with 1 to prove a row was written once, or with 0 to prove none was.
    ''' </summary>
    Private Shared Function Count(ByVal sql As String) As Integer
        Return MastersTests.Count(sql)
    End Function

    <Fact>
    Public Sub CourseSubjectTool_SavesTheToolsOfAnAssessment()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        ' The choices run from section down to trial, as a user fills them, before View builds the
        ' tool grid. The assertions come after Close, so the form is closed even when a check
        ' fails.
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubjectTool)
        Pick(f.cboSection, 1)
        Pick(f.cboCourse, 1)
        ' The lists carry the course's own ids: course part, course subject, course subject assessment.
        Pick(f.cboPart, CourseSettingsTests.CoursePartId)
        Pick(f.cboSubject, CourseSettingsTests.CourseSubjectId)
        Pick(f.cboAssessment, CourseSettingsTests.CsaId)
        Pick(f.cboTerm, CourseSettingsTests.TermId)
        Pick(f.cboTrial, CourseSettingsTests.TrialId)
        ' View fills the grid. Row 0 is then typed as a user would: cell 2 takes tool id 101, cell
        ' 3 its name, cell 4 the max. mark 25 and cell 5 the order 1.
        f.btnView.PerformClick()
        With f.dgvCourseSubjectTool.Rows(0)
            .Cells(2).Value = 101 : .Cells(3).Value = "Class Response" : .Cells(4).Value = 25 : .Cells(5).Value = 1
        End With
        f.btnSave.PerformClick()
        f.Close()
        ' Trial row 801 comes from AddSettings. A count of exactly 1 shows Save wrote the tool
        ' once with the typed max. mark. Assert.True with All() is used here instead of
        ' Assert.Equal so a failure prints the form's messages.
        Assert.True(1 = Count("SELECT COUNT(*) FROM USACourseSubjectTrialTool WHERE CourseSubjectTrialId=801 AND ToolId=101 AND MaxMark=25"), All())
    End Sub

    ''' <summary>The criteria screen on tool 101 (Class Response, max. 25) of assessment 801, shown.</summary>
    Private Shared Function ShowCriteria() As frmCourseSubjectCriteria
        ' Makes the same picks as the tools screen, plus tool 101, which AddTool has already
        ' written. Show fills the criteria grid, and the form stays open so the caller can edit it
        ' and must close it.
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubjectCriteria)
        Pick(f.cboSection, 1)
        Pick(f.cboCourse, 1)
        Pick(f.cboPart, CourseSettingsTests.CoursePartId)
        Pick(f.cboSubject, CourseSettingsTests.CourseSubjectId)
        Pick(f.cboAssessment, CourseSettingsTests.CsaId)
        Pick(f.cboTerm, CourseSettingsTests.TermId)
        Pick(f.cboTrial, CourseSettingsTests.TrialId)
        Pick(f.cboTool, 101)
        f.btnShow.PerformClick()
        Return f
    End Function

    Private Shared Sub AddTool()
        CourseSettingsTests.AddSettings(4)
        ' Writes tool row 801 straight into the table (trial 801, tool 101, max. mark 25, order
        ' 1), so the criteria facts do not depend on the tools screen's Save. Its id 801 is the
        ' CourseSubjectTrialToolId that the criteria rows and criteria marks point to.
        Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder) VALUES (801, 801, 101, 25, 1)")
    End Sub

    <Fact>
    Public Sub CourseSubjectCriteria_SavesTheCriteriaOfATool()
        StartPatched()
        AddTool()
        Dim f = ShowCriteria()
        With f.dgvCourseSubjectCriteria.Rows(0)
            ' Cell 2 takes criteria id 101, cell 4 the name, cell 5 a max. mark of 25 equal to the
            ' tool's 25, and cell 6 the order 1. Cell 3 is left as the grid set it.
            .Cells(2).Value = 101 : .Cells(4).Value = "Listening comprehension" : .Cells(5).Value = 25 : .Cells(6).Value = 1
        End With
        f.btnSave.PerformClick()
        f.Close()
        ' The criteria row must hang off tool row 801 with criteria 101 and max. mark 25, and
        ' appear exactly once.
        Assert.True(1 = Count("SELECT COUNT(*) FROM USACourseSubjectToolCriteria WHERE CourseSubjectTrialToolId=801 AND CriteriaId=101 AND MaxMark=25"), All())
    End Sub

    <Fact>
    Public Sub CourseSubjectCriteria_HidesAnEmptyCriteriaListSoTheDownKeyStaysInTheCell()
        StartPatched()
        AddTool()
        Dim f = ShowCriteria()
        ' A criteria name that no criteria master row starts with, typed in the criteria cell's text box, then Down in it.
        f.dgvCourseSubjectCriteria.CurrentCell = f.dgvCourseSubjectCriteria.Rows(0).Cells(4)
        ' The two handlers are private, so they are reached by reflection. A new TextBox holding
        ' "Zz" is passed as the sender, because the handler reads the typed text from its sender.
        Dim typed As New TextBox With {.Text = "Zz"}
        f.GetType().GetMethod("dgvTxbxCriteria_TextChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {typed, EventArgs.Empty})
        ' Visibility is read after the text change and before Down is pressed, which is the moment
        ' the list would have to be hidden. Down is still sent so that any exception from the key
        ' handler surfaces through Invoke and fails the fact.
        Dim listShown = f.dgvList.Visible
        f.GetType().GetMethod("dgvTxbxCriteria_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {typed, New KeyEventArgs(Keys.Down)})
        f.Close()
        Assert.False(listShown, All())
    End Sub

    <Fact>
    Public Sub CourseSubjectCriteria_RefusesToDeleteCriteriaWithMarks()
        StartPatched()
        AddTool()
        ' A criteria row 801 on tool 801, and below it a criteria mark of 20. That mark is what
        ' makes Delete refuse.
        Exec("INSERT INTO USACourseSubjectToolCriteria (CourseSubjectToolCriteriaId, CourseSubjectTrialToolId, CriteriaId, MaxMark, CriteriaOrder) VALUES (801, 801, 101, 25, 1)")
        Exec("INSERT INTO USACriteriaMarkEntryDet (CriteriaEntryDetId, ToolEntryDetId, CourseSubjectToolCriteriaId, Mark) VALUES (801, 801, 801, 20)")
        Dim f = ShowCriteria()
        f.btnDelete.PerformClick()
        f.Close()
        ' The refusal only has to be among the recorded messages, so the check uses Any with
        ' Contains, and it skips Nothing entries before calling Contains on them.
        Assert.True(Messages.Any(Function(m) m IsNot Nothing AndAlso m.Contains("Can't Delete; Criteria Mark Entry already done.")), All())
        ' The criteria row is still counted once, which shows the refusal stopped the delete
        ' before any row was removed.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USACourseSubjectToolCriteria WHERE CourseSubjectToolCriteriaId=801"))
    End Sub

    ''' <summary>Assessment 801 with a sub-subject (subject master 802, Reading) of max. score 25, as the sub-subject screen saves it.</summary>
    Private Shared Function SaveSubSubject() As frmCourseSubSubject
        ' Subject master 802 (status 'N') must exist before Save, since the grid row names it by
        ' id 802. The form is returned already closed; callers check the database rather than the
        ' form.
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (802, 'Reading', 'RD', 'N')")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubSubject)
        Pick(f.cboSection, 1)
        Pick(f.cboCourse, 1)
        Pick(f.cboSubject, CourseSettingsTests.CourseSubjectId)
        Pick(f.cboAssessment, CourseSettingsTests.CsaId)
        Pick(f.cboTerm, CourseSettingsTests.TermId)
        Pick(f.cboTrial, CourseSettingsTests.TrialId)
        f.btnView.PerformClick()
        With f.dgvCourseSubSubject.Rows(0)
            .Cells(2).Value = 802 : .Cells(3).Value = "Reading" : .Cells(4).Value = 25 : .Cells(5).Value = 1
        End With
        f.btnSave.PerformClick()
        f.Close()
        Return f
    End Function

    <Fact>
    Public Sub CourseSubSubject_SavesASubSubjectOfAnAssessment()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        SaveSubSubject()
        ' The sub-subject row must tie trial 801, course subject 801 and master 802 together with
        ' the max. score 25 typed in the grid.
        Assert.True(1 = Count("SELECT COUNT(*) FROM USACourseSubSubjectTrial WHERE CourseSubjectTrialId=801 AND CourseSubjectId=801 AND SubjectId=802 AND MaxScore=25"), All())
    End Sub

    <Fact>
    Public Sub CourseSubSubjectTool_SavesTheToolsOfASubSubject()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (802, 'Reading', 'RD', 'N')")
        ' The sub-subject trial row 801 is written directly, so only the sub-subject tool screen's
        ' Save is exercised here. The sub-subject picker is then set by master id 802, not by this
        ' row's id.
        Exec("INSERT INTO USACourseSubSubjectTrial (CourseSubSubjectTrialId, CourseSubjectTrialId, CourseSubjectId, SubjectId, MaxScore, SubSubjectOrder) VALUES (801, 801, 801, 802, 25, 1)")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubSubjectTool)
        Pick(f.cboSection, 1)
        Pick(f.cboCourse, 1)
        Pick(f.cboSubject, CourseSettingsTests.CourseSubjectId)
        Pick(f.cboSubSubject, 802)
        Pick(f.cboAssessment, CourseSettingsTests.CsaId)
        Pick(f.cboTerm, CourseSettingsTests.TermId)
        Pick(f.cboTrial, CourseSettingsTests.TrialId)
        f.btnView.PerformClick()
        With f.dgvCourseSubjectTool.Rows(0)
            .Cells(2).Value = 101 : .Cells(3).Value = "Class Response" : .Cells(4).Value = 25 : .Cells(5).Value = 1
        End With
        f.btnSave.PerformClick()
        f.Close()
        ' The tool row is keyed by CourseSubSubjectTrialId 801, the row seeded above, not by the
        ' assessment's trial row.
        Assert.True(1 = Count("SELECT COUNT(*) FROM USACourseSubSubjectTrialTool WHERE CourseSubSubjectTrialId=801 AND ToolId=101 AND MaxMark=25"), All())
    End Sub

    <Fact>
    Public Sub CourseSubSubjectTool_HidesAnEmptyToolListSoTheDownKeyStaysInTheCell()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (802, 'Reading', 'RD', 'N')")
        Exec("INSERT INTO USACourseSubSubjectTrial (CourseSubSubjectTrialId, CourseSubjectTrialId, CourseSubjectId, SubjectId, MaxScore, SubSubjectOrder) VALUES (801, 801, 801, 802, 25, 1)")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubSubjectTool)
        Pick(f.cboSection, 1)
        Pick(f.cboCourse, 1)
        Pick(f.cboSubject, CourseSettingsTests.CourseSubjectId)
        Pick(f.cboSubSubject, 802)
        Pick(f.cboAssessment, CourseSettingsTests.CsaId)
        Pick(f.cboTerm, CourseSettingsTests.TermId)
        Pick(f.cboTrial, CourseSettingsTests.TrialId)
        f.btnView.PerformClick()
        ' A tool name that no tool master row starts with, then Down in the text box.
        f.dgvCourseSubjectTool.CurrentCell = f.dgvCourseSubjectTool.Rows(0).Cells(3)
        ' EditingControl is Nothing unless a cell is in edit, so BeginEdit must come first. "Zz"
        ' is then typed into the grid's real editing control, and only the private KeyDown handler
        ' is invoked by reflection, with that control as its sender.
        f.dgvCourseSubjectTool.BeginEdit(True)
        f.dgvCourseSubjectTool.EditingControl.Text = "Zz"
        ' The tool list's visibility is taken right after typing, before Down is sent, which is
        ' when an empty match list must already be hidden.
        Dim listShown = f.dgvTool.Visible
        f.GetType().GetMethod("txtBoxTool_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.dgvCourseSubjectTool.EditingControl, New KeyEventArgs(Keys.Down)})
        f.Close()
        Assert.False(listShown, All())
    End Sub

    ''' <summary>The tools screen on assessment 801, shown, with tool 101 (Class Response, order 1) on row 0 and its max. mark cell in edit.</summary>
    Private Shared Function EditToolMaxMark() As frmCourseSubjectTool
        ' Follows the same picks as the first fact, but leaves max. mark cell 4 empty. It then
        ' makes that cell current and puts it in edit, with its text selected, so the caller can
        ' type through EditingControl.
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubjectTool)
        Pick(f.cboSection, 1)
        Pick(f.cboCourse, 1)
        Pick(f.cboPart, CourseSettingsTests.CoursePartId)
        Pick(f.cboSubject, CourseSettingsTests.CourseSubjectId)
        Pick(f.cboAssessment, CourseSettingsTests.CsaId)
        Pick(f.cboTerm, CourseSettingsTests.TermId)
        Pick(f.cboTrial, CourseSettingsTests.TrialId)
        f.btnView.PerformClick()
        With f.dgvCourseSubjectTool.Rows(0)
            .Cells(2).Value = 101 : .Cells(3).Value = "Class Response" : .Cells(5).Value = 1
        End With
        f.dgvCourseSubjectTool.CurrentCell = f.dgvCourseSubjectTool.Rows(0).Cells(4)
        f.dgvCourseSubjectTool.BeginEdit(True)
        Return f
    End Function

    <Fact>
    Public Sub CourseSubjectTool_TotalFollowsTheMaxMarkTypedAndAClearedMarkLeavesTheRowQuietly()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        Dim f = EditToolMaxMark()
        f.dgvCourseSubjectTool.EditingControl.Text = "20"
        ' The total is read while the cell is still in edit. With 20 typed and no other tool row,
        ' the running total must be "20" at once, not only after the edit is committed.
        Dim total = f.txtToolMaxMark.Text
        ' The mark is cleared again and the user moves on to the next row.
        f.dgvCourseSubjectTool.EditingControl.Text = ""
        ' EndEdit commits the empty mark. Moving CurrentCell to row 1 then runs the grid's leave
        ' and validation paths. Assert.Empty on Messages proves that none of them raised a box for
        ' the empty mark.
        f.dgvCourseSubjectTool.EndEdit()
        f.dgvCourseSubjectTool.CurrentCell = f.dgvCourseSubjectTool.Rows(1).Cells(3)
        f.Close()
        Assert.Equal("20", total)
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub CoursePromotionSettings_SavesTheCoursePromotionMethod()
        StartPatched()
        ' Only the course is needed here; the promotion method is stored per course. The expected
        ' value is the enum converted with CInt, so the check follows the enum and not a fixed
        ' number.
        CourseSettingsTests.AddCourse()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCoursePromotionSettings)
        Pick(f.cboCourse, 1)
        f.rdbInternalAndTerminal.Checked = True
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(1 = Count("SELECT COUNT(*) FROM USACoursePromotionSetting WHERE CourseId=1 AND PromotionMethod=" & CInt(genumPromotionMethod.proMtInternalandTerminal)), All())
    End Sub

    <Fact>
    Public Sub FinalAssessmentSettings_SavesTheTermlyConversionOfAnAssessmentType()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmFinalAssessmentSettings)
        Pick(f.cboCourse, 1)
        Pick(f.cboTerm, CourseSettingsTests.TermId)
        Pick(f.cboSubject, CourseSettingsTests.CourseSubjectId)
        Pick(f.cboAssessmentType, CourseSettingsTests.AssessmentId)
        ' The checklist must hold exactly one assessment, the one trial of assessment type 801,
        ' before item 0 is ticked. Otherwise ticking index 0 would save a different or missing
        ' item.
        Assert.True(f.chklistAssessments.Items.Count = 1, All())
        f.chklistAssessments.SetItemChecked(0, True)
        f.rbtAvg.Checked = True
        f.btnSave.PerformClick()
        f.Close()
        ' The join checks both the header and the detail row: trial 801 of assessment 801 in term
        ' 801, saved with AvgBestSum 'A' from the Average radio button.
        Assert.True(1 = Count("SELECT COUNT(*) FROM USACourseFinalSetting INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId WHERE CourseSubjectAssessmentId=801 AND TermId=801 AND AvgBestSum='A' AND TrialId=801"), All())
    End Sub

    <Fact>
    Public Sub StudentOptionalSubject_SaveAllSetsTheOptionForTheClass()
        StartPatched()
        CourseSettingsTests.AddSettings(2)
        ' Division 801 and student 8001 (not terminated) give the class one student who has no
        ' option yet.
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (801, 1, 'A', 1)")
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (8001, '8001', 'Anu', 1, 1, 801, False)")
        ' Subject 801 becomes an optional subject whose options are the 'T' subjects.
        Exec("UPDATE USASubjectMaster SET SubjectStatus='O' WHERE SubjectId=801")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (803, 'Hindi', 'HIN', 'T')")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmStudentOptionalSubject)
        Pick(f.cboCourse, 1)
        ' The optional subject is found through its picker button (frmSelect returns a Long id).
        Using picker As New MastersTests()
            ' The picker is answered with the name "Test Subject". The saved row must carry
            ' CourseSubjectId 801, so that name has to resolve to the chain's course subject.
            ' Using disposes the answerer, so it answers only this click.
            picker.AnswerPicker("Test Subject")
            f.btnPopupOptSub.PerformClick()
        End Using
        Pick(f.cboOption, 803)
        ' Exactly one student, 8001, must be listed as having no option before Save All writes the
        ' option for everyone listed.
        Assert.True(1 = f.lvStudNotSetOption.Items.Count, All())
        f.btnSaveAll.PerformClick()
        f.Close()
        Assert.True(1 = Count("SELECT COUNT(*) FROM USAStudentOptions WHERE AdmissionNo=8001 AND CourseSubjectId=801 AND SubjectId=803"), All())
    End Sub

    <Fact>
    Public Sub SetAssessmentOrder_SelectsPart1AndSavesTheOrderOfTwoAssessments()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        ' A second trial, 802, of the same assessment type, and its course subject trial row 802
        ' with order 2. Together with row 801 this gives two assessments whose orders can be
        ' swapped.
        Exec("INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (802, 'Unit Test 2', ?)", CourseSettingsTests.AssessmentId)
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (802, ?, ?, 802, 2, 25)", CourseSettingsTests.CsaId, CourseSettingsTests.TermId)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmSetAssessmentOrder)
        Pick(f.cboSection, 1)
        Pick(f.cboCourse, 1)
        ' The course's only part is Part-1: the screen selects it, locks it and fills the assessment types.
        Dim part = f.cboPart.SelectedValue
        Pick(f.cboAssessment, CourseSettingsTests.AssessmentId)
        Pick(f.cboTerm, CourseSettingsTests.TermId)
        ' Each pair holds a trial id and its new order: trial 801 (TrialId) gets 2 and trial 802
        ' gets 1. Save is pressed once per pair, so the two orders swap.
        For Each order In {New Integer() {CourseSettingsTests.TrialId, 2}, New Integer() {802, 1}}
            Pick(f.cboTrial, order(0))
            f.txtOrder.Text = CStr(order(1))
            f.btnSave.PerformClick()
        Next
        f.Close()
        Assert.True(part IsNot Nothing AndAlso CInt(part) = gcnstPart1Id, All())
        ' Both rows must match their new orders, so the count is 2. Assert.Empty then proves that
        ' no warning was raised when each order was saved, even though order 1 was still held by
        ' trial 801 when trial 802 was saved.
        Assert.True(2 = Count("SELECT COUNT(*) FROM USACourseSubjectTrial WHERE (CourseSubjectTrialId=801 AND TrialOrder=2) OR (CourseSubjectTrialId=802 AND TrialOrder=1)"), All())
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub SetSubSubjectOrder_SavesTheOrderOfTheSubSubject()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (802, 'Reading', 'RD', 'N')")
        Exec("INSERT INTO USACourseSubSubjectTrial (CourseSubSubjectTrialId, CourseSubjectTrialId, CourseSubjectId, SubjectId, MaxScore, SubSubjectOrder) VALUES (801, 801, 801, 802, 25, 1)")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmSetSubSubjectOrder)
        Pick(f.cboSection, 1)
        Pick(f.cboCourse, 1)
        Pick(f.cboSubject, CourseSettingsTests.CourseSubjectId)
        f.btnView.PerformClick()
        ' After View, row 0 must show sub-subject master 802 in cell 2 before its order cell 4 is
        ' changed from 1 to 3.
        Assert.True(802 = CInt(f.DgvSetSubSubjectOrder.Rows(0).Cells(2).Value), All())
        f.DgvSetSubSubjectOrder.Rows(0).Cells(4).Value = 3
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(1 = Count("SELECT COUNT(*) FROM USACourseSubSubjectTrial WHERE CourseSubSubjectTrialId=801 AND SubSubjectOrder=3"), All())
    End Sub

    <Fact>
    Public Sub CoursewisePeriodicalAssessment_SavesTheGroupWithItsAssessment()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        ' Periodic assessment group 801, marked promotion based 'Y', is the group chosen below.
        Exec("INSERT INTO USAPeriodicAssessment (PeriodicAssessmentId, PeriodicAssessment, PromotionBased) VALUES (801, 'PA 1', 'Y')")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCoursewisePeriodicalAssessment)
        Pick(f.cboCourse, 1)
        Pick(f.cboTerm, CourseSettingsTests.TermId)
        Pick(f.cboPeriodicaAssessmentGroup, 801)
        f.txtGroupOrder.Text = "1"
        Pick(f.cboAssessmentType, CourseSettingsTests.AssessmentId)
        ' Only trial 801 of assessment type 801 may be listed. Its score is converted to a maximum
        ' of 10; Add puts it into the group, and Save writes the group with its details.
        Assert.True(f.chklistAssessment.Items.Count = 1, All())
        f.chklistAssessment.SetItemChecked(0, True)
        f.txtToMax.Text = "10"
        f.btnAdd.PerformClick()
        f.btnSave.PerformClick()
        f.Close()
        ' The join needs the header (course 1, term 801, group 801) and a detail row for
        ' assessment 801, trial 801 with ConvertScore 10. Missing either one makes the count 0.
        Assert.True(1 = Count("SELECT COUNT(*) FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId WHERE CourseId=1 AND TermId=801 AND PeriodicAssessmentId=801 AND AssessmentId=801 AND TrialId=801 AND ConvertScore=10"), All())
    End Sub

    <Fact>
    Public Sub NewTabulationMethod_MovesTheCheckedCourseToTheNewMethod()
        StartPatched()
        CourseSettingsTests.AddCourse()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmNewTabulationMethod)
        Pick(f.cboSection, 1)
        ' The course from AddCourse must be the only one listed under the old tabulation method
        ' before it is ticked.
        Assert.True(1 = f.lvOldTabulation.Items.Count, All())
        f.lvOldTabulation.Items(0).Checked = True
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(Messages.Contains("Updated Successfully"), All())
        ' Exactly one USATabulationMethod row for course 1 shows the course was moved to the new
        ' method once.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USATabulationMethod WHERE CourseId=1"))
    End Sub

    <Fact>
    Public Sub NewTabulationMethod_RefusesACourseWithMarkEntries()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        ' A trial mark entry with a mark of 20 for admission number 8001 is what makes the move
        ' refused.
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (801, 801, 801, 801)")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (801, 801, 8001, 20, 'P')")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmNewTabulationMethod)
        Pick(f.cboSection, 1)
        f.lvOldTabulation.Items(0).Checked = True
        f.btnSave.PerformClick()
        f.Close()
        ' StartsWith is used because the refusal text may run on after this opening. No tabulation
        ' row may be written.
        Assert.True(Messages.Any(Function(m) m IsNot Nothing AndAlso m.StartsWith("Cannot change to RALLEREL 2019-20 Model, Mark Entry already done.")), All())
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USATabulationMethod WHERE CourseId=1"))
    End Sub

    <Fact>
    Public Sub ToolsAndPromotionMethod_RefuseChangesWhereMarksOrRanksExist()
        StartPatched()
        AddTool()
        ' Three blockers are seeded: a tool mark of 20 on tool 801, a saved promotion setting 801
        ' using the overall method, and a trial rank list row for course 1 that points to that
        ' setting.
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark) VALUES (801, 801, 801, 20)")
        Exec("INSERT INTO USACoursePromotionSetting (PromotionSettingId, CourseId, PromotionMethod) VALUES (801, 1, ?)", CInt(genumPromotionMethod.proMtOverAll))
        Exec("INSERT INTO USATrialRankList (RankListId, CourseId, PromotionSettingId, AdmissionNo, TermId, TrialId) VALUES (801, 1, 801, 8001, 801, 801)")
        ' Tools with tool marks: View locks the choices and the grid, Delete is refused.
        Dim t = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubjectTool)
        Pick(t.cboSection, 1)
        Pick(t.cboCourse, 1)
        Pick(t.cboPart, CourseSettingsTests.CoursePartId)
        Pick(t.cboSubject, CourseSettingsTests.CourseSubjectId)
        Pick(t.cboAssessment, CourseSettingsTests.CsaId)
        Pick(t.cboTerm, CourseSettingsTests.TermId)
        Pick(t.cboTrial, CourseSettingsTests.TrialId)
        t.btnView.PerformClick()
        ' Locking is read right after View, before Delete: the trial choice must be disabled and
        ' the grid read-only.
        Dim locked = Not t.cboTrial.Enabled AndAlso t.dgvCourseSubjectTool.ReadOnly
        t.btnDelete.PerformClick()
        t.Close()
        ' A promotion method of a ranked course: a new one is refused; the saved one loads locked and Delete is refused.
        Dim p = Open(Global.RALLEREL.My.MyProject.Forms.frmCoursePromotionSettings)
        Pick(p.cboCourse, 1)
        p.rdbInternalAndTerminal.Checked = True
        ' Saving Internal and Terminal is refused because ranks exist. The double-click on cell 3
        ' of row 0 then loads the saved overall setting, which must leave its radio buttons
        ' disabled.
        p.btnSave.PerformClick()
        p.dgvCoursePromotion.CurrentCell = p.dgvCoursePromotion.Rows(0).Cells(3)
        p.GetType().GetMethod("dgvCoursePromotion_CellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p, {p.dgvCoursePromotion, New DataGridViewCellEventArgs(3, 0)})
        Dim promotionLocked = Not p.rdbOverAll.Enabled
        p.btnDelete.PerformClick()
        p.Close()
        Assert.True(locked AndAlso promotionLocked, All())
        ' Each of the three refusals must appear word for word. The refusal text is put in front
        ' of the messages, so a failure names the one that is missing.
        For Each refusal In {"Can't Delete; Tool Mark Entry already done.", "Can't Save, Rank Generation already done.", "Can't Delete, Rank Generation already done."}
            Assert.True(Messages.Contains(refusal), refusal & ": " & All())
        Next
        ' Both rows survive unchanged: tool 801 is still there, and the promotion method is still
        ' the overall one, not Internal and Terminal.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USACourseSubjectTrialTool WHERE CourseSubjectTrialToolId=801"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USACoursePromotionSetting WHERE CourseId=1 AND PromotionMethod=" & CInt(genumPromotionMethod.proMtOverAll)))
    End Sub

    <Fact>
    Public Sub MEStudentOptionalSubject_ChangesAStudentsOptionAfterMarkEntry()
        StartPatched()
        CourseSettingsTests.AddSettings(4)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (801, 1, 'A', 1)")
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (8001, '8001', 'Anu', 1, 1, 801, False)")
        Exec("UPDATE USASubjectMaster SET SubjectStatus='O' WHERE SubjectId=801")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (803, 'Hindi', 'HIN', 'T')")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (804, 'Sanskrit', 'SKT', 'T')")
        ' Anu takes Hindi, and Hindi marks are entered for her division.
        Exec("INSERT INTO USAStudentOptions (OptionId, AdmissionNo, CourseSubjectId, SubjectId) VALUES (801, 8001, 801, 803)")
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (801, 801, 801, 801)")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (801, 801, 8001, 20, 'P')")
        Exec("INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate, SubjectId) VALUES (801, 801, 801, 1, '2026-06-01 00:00:00', 803)")
        ' CardDialogs must exist before the student picker opens, because the picker is answered
        ' by ticking every student as soon as it appears.
        dialogs = New CardDialogs()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmMEStudentOptionalSubject)
        Pick(f.cboCourse, 1)
        Pick(f.cboDivision, 801)
        Pick(f.cboOptSub, CourseSettingsTests.CourseSubjectId)
        Pick(f.cboOption, 803)
        f.btnPopupStudent.PerformClick()
        Pick(f.cboChangeOption, 804)
        f.btnSave.PerformClick()
        ' After the save the To choice is back at --SELECT--.
        Dim toReset = f.cboChangeOption.SelectedValue IsNot Nothing AndAlso CLng(f.cboChangeOption.SelectedValue) = gSelectNoId
        f.Close()
        Assert.True(1 = Count("SELECT COUNT(*) FROM USAStudentOptions WHERE OptionId=801 AND SubjectId=804"), All())
        Assert.Empty(Messages)
        Assert.True(toReset)
        ' The marks are now entered by Sanskrit for the division: its entry-by row replaces Hindi's.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USATrialEntryBy WHERE TrialEntryId=801 AND DivisionId=801 AND SubjectId=804"))
        ' No entry-by row may keep Hindi. The count covers all subject 803 rows, not just those of
        ' division 801.
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USATrialEntryBy WHERE SubjectId=803"))
    End Sub
End Class
