Imports RALLEREL
Imports Xunit

''' <summary>
''' Course settings: tests through the form's own buttons, behind the licence check
''' (TestData.StartBehindLicenceCheck, TestData.Messages as in MastersTests). Each test adds its own
''' section and course with plain SQL on conSchool.
''' </summary>
Public Class CourseSettingsTests

    ''' <summary>
    ''' Adds section 1 ('Primary') and its course 1 ('I'), the ids that later PickValue calls
    ''' choose; AddSettings already calls this, so a test calls one or the other but not both.
    ''' </summary>
    Friend Shared Sub AddCourse()
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (1, 'Primary', 1)")
        Exec("INSERT INTO Courses (CourseID, Description, ConfirmCourse, CourseOrder, SectionID) VALUES (1, 'I', 'I', 1, 1)")
    End Sub

    ''' <summary>
    ''' Gives the combo focus, then walks its items in order and sets SelectedIndex on the first
    ''' DataRowView whose first column equals id, so the form's own selection handlers run. Items of
    ''' other types are skipped, and when nothing matches the selection is left unchanged.
    ''' </summary>
    Friend Shared Sub PickValue(ByVal cbo As ComboBox, ByVal id As Long)
        cbo.Select()
        For i As Integer = 0 To cbo.Items.Count - 1
            ' CLng on the first column assumes that column holds a number for every DataRowView
            ' item in the list.
            If TypeOf cbo.Items(i) Is DataRowView AndAlso CLng(CType(cbo.Items(i), DataRowView)(0)) = id Then
                cbo.SelectedIndex = i
                Exit Sub
            End If
        Next
    End Sub

    <Fact>
    Public Sub CoursePart_LinksCourseWithPartAndRefusesTheSameLinkTwice()
        TestData.StartPatched()
        AddCourse()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCoursePart)
        ' Both passes make the same choices, so the second Save repeats the first link exactly;
        ' the assertions expect one stored row with EntryMethod 'M' (set by rbMark) and the
        ' duplicate message.
        For attempt As Integer = 1 To 2
            PickValue(f.cboSection, 1)
            PickValue(f.CboCourse, 1)
            PickValue(f.cboPart, gcnstPart2Id)
            ' Any grading scale will do here, so the first one in the list is taken.
            MastersTests.PickFirst(f.cboGradingScale)
            f.rbMark.Checked = True
            f.btnSave.PerformClick()
        Next
        f.Close()
        Assert.Equal(1, MastersTests.Count("SELECT COUNT(*) FROM USACoursePart WHERE CourseId=1 AND PartId=" & gcnstPart2Id & " AND EntryMethod='M'"))
        Assert.Contains(TestData.Messages, Function(m) m IsNot Nothing AndAlso m.Contains("Course Part already exists"))
    End Sub

    <Fact>
    Public Sub CoursePart_SavesTwoPartsAndChoosingTheCourseShowsItsParts()
        TestData.StartPatched()
        AddCourse()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCoursePart)
        ' Each pass picks section, course, part and scale again, so the second save does not
        ' depend on what the form keeps after the first one.
        For Each part In {gcnstPart2Id, gcnstPart3Id}
            PickValue(f.cboSection, 1)
            PickValue(f.CboCourse, 1)
            PickValue(f.cboPart, part)
            MastersTests.PickFirst(f.cboGradingScale)
            f.btnSave.PerformClick()
        Next
        ' After Refresh, picking section and course again is what should select that course's rows
        ' in the grid; the test expects exactly one selected row, whose sixth cell reads "I".
        f.btnRefresh.PerformClick()
        PickValue(f.cboSection, 1)
        PickValue(f.CboCourse, 1)
        Dim shown = f.dgvCoursePart.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(5).Value)).ToList()
        f.Close()
        Assert.Equal(2, MastersTests.Count("SELECT COUNT(*) FROM USACoursePart WHERE CourseId=1 AND PartId IN (2, 3)"))
        ' NoErrors supplies the collected messages as the failure text, so a broken save shows
        ' why.
        Assert.True(TestData.Messages.Count = 0, NoErrors())
        Assert.Equal({"I"}, shown)
    End Sub

    ' Ids of the course settings chain the tests add with SQL (above 100: ids up to 100 are predefined).
    Friend Const CoursePartId As Integer = 801, SubjectId As Integer = 801, CourseSubjectId As Integer = 801
    ''' <summary>
    ''' All these ids can share 801 because each one keys a different table; tests that need a
    ''' second row in the same table use 802, 803, 811 or 812 directly.
    ''' </summary>
    Friend Const AssessmentId As Integer = 801, CsaId As Integer = 801, TermId As Integer = 801, TrialId As Integer = 801, CstId As Integer = 801

    ''' <summary>
    ''' Course I of section Primary with its settings down to the given level: 1 part (Part-1, a
    ''' grading scale), 2 a subject on it, 3 an assessment type on the subject, 4 an assessment of
    ''' a term (max. mark 25). Subject, assessment type, term and assessment masters always exist.
    ''' </summary>
    Friend Shared Sub AddSettings(ByVal level As Integer)
        ' Levels are cumulative: level 4 runs all four inserts, each row pointing at the one
        ' before (course part 801, then course subject 801, then assessment 801, then trial 801).
        ' Level 0 gives only the course and the masters.
        AddCourse()
        ' Grade type 801 has one grade, 'A', covering 0 to 100 percent, so any mark falls inside
        ' the scale.
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (801, 'Test Scale')")
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (8011, 1, 'A', 801, 2, 0, 100)")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?, 'Test Subject', 'TST', 'N')", SubjectId)
        Exec("INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (?, 'Test Assessment', 'TA', 'I')", AssessmentId)
        Exec("INSERT INTO USATermMaster (TermId, TermName, TermOrder) VALUES (?, 'Test Term', 9)", TermId)
        Exec("INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (?, 'Unit Test 1', ?)", TrialId, AssessmentId)
        If level >= 1 Then Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?, 1, ?, 801, 'M')", CoursePartId, CInt(gcnstPart1Id))
        If level >= 2 Then Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?, ?, ?, 1, 'Y')", CourseSubjectId, CoursePartId, SubjectId)
        If level >= 3 Then Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?, ?, ?, 100, 1, 'Y')", CsaId, CourseSubjectId, AssessmentId)
        If level >= 4 Then Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?, ?, ?, ?, 1, 25)", CstId, CsaId, TermId, TrialId)
    End Sub

    ''' <summary>
    ''' True when any message contains text; null entries are skipped, so a null message cannot
    ''' throw here.
    ''' </summary>
    Private Shared Function Saw(ByVal text As String) As Boolean
        Return TestData.Messages.Any(Function(m) m IsNot Nothing AndAlso m.Contains(text))
    End Function

    ''' <summary>
    ''' Joins every message with " | " into the text of a failing assertion; with no messages the
    ''' result is empty.
    ''' </summary>
    Private Shared Function NoErrors() As String
        Return String.Join(" | ", TestData.Messages)
    End Function

    <Fact>
    Public Sub CourseSubject_LinksASubjectToTheCoursePartAndRefusesItTwice()
        ' Level 1 supplies course part 801 on Part 1, the link the form's part choice resolves to;
        ' the second pass repeats the same subject.
        TestData.StartPatched()
        AddSettings(1)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubject)
        For attempt As Integer = 1 To 2
            PickValue(f.cboSection, 1)
            PickValue(f.cboCourse, 1)
            PickValue(f.cboPart, gcnstPart1Id)
            PickValue(f.cboSubject, SubjectId)
            f.btnSave.PerformClick()
        Next
        f.Close()
        Assert.Equal(1, MastersTests.Count("SELECT COUNT(*) FROM USACourseSubject WHERE CoursePartId=801 AND SubjectId=801 AND ReportCardSubject='Y'"))
        Assert.True(Saw("Subject already added to the Course"), NoErrors())
    End Sub

    ''' <summary>Course I gets Part 2 (course part 803) with the subject linked as course subject 802.</summary>
    Private Shared Sub AddPart2Subject()
        ' Needs AddSettings first, for course 1, grade type 801 and the subject master.
        ' EntryMethod here is 'G', not the 'M' used for Part 1.
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (803, 1, ?, 801, 'G')", CInt(gcnstPart2Id))
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (802, 803, ?, 1, 'Y')", SubjectId)
    End Sub

    <Fact>
    Public Sub CourseSubject_DeleteRemovesEveryAssessmentTypeOfTheLink()
        TestData.StartPatched()
        AddSettings(1)
        ' A second assessment master gives course subject 802 two assessment types; the loop below
        ' uses ids a + 10, so 801 gives assessment row and trial 811, and 802 gives 812, each with
        ' weightage 50.
        Exec("INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (802, 'Second Assessment', 'SA', 'I')")
        AddPart2Subject()
        For Each a In {801, 802}
            Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?, 802, ?, 50, 1, 'Y')", a + 10, a)
            Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?, ?, ?, ?, 1, 25)", a + 10, a + 10, TermId, TrialId)
        Next
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubject)
        ' Makes cell 6 of the grid row whose first cell is "802" current, then calls the form's
        ' non-public double-click handler by reflection with that column and row, loading the link
        ' as a double-click would, before Delete.
        f.dgvCourseSubject.CurrentCell = f.dgvCourseSubject.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "802").Cells(6)
        GetType(frmCourseSubject).GetMethod("dgvCourseSubject_CellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.dgvCourseSubject, New DataGridViewCellEventArgs(6, f.dgvCourseSubject.CurrentCell.RowIndex)})
        f.btnDelete.PerformClick()
        f.Close()
        ' Both the course subject and all of its assessment type rows must be gone after Delete.
        Assert.True(0 = MastersTests.Count("SELECT COUNT(*) FROM USACourseSubject WHERE CourseSubjectId=802"), NoErrors())
        Assert.Equal(0, MastersTests.Count("SELECT COUNT(*) FROM USACourseSubjectAssessment WHERE CourseSubjectId=802"))
    End Sub

    <Fact>
    Public Sub CoursePart_AllCoursesLinksACourseThatFollowsOneWithMarks()
        TestData.StartPatched()
        ' Course 1 is fully set up to a trial, and the mark entry row gives it marks. Course 2
        ' ('II', order 2, same section) has no part yet.
        AddSettings(4)
        Exec("INSERT INTO Courses (CourseID, Description, ConfirmCourse, CourseOrder, SectionID) VALUES (2, 'II', 'II', 2, 1)")
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (1, ?, ?, ?)", CstId, CourseSubjectId, TermId)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCoursePart)
        PickValue(f.cboSection, 1)
        ' Picks the entry whose first column is -9999. The assertion expects Part 1 to be linked
        ' to course 2 with no error message.
        PickValue(f.CboCourse, -9999)
        PickValue(f.cboPart, gcnstPart1Id)
        ' 801 is the grading scale AddSettings created.
        PickValue(f.cboGradingScale, 801)
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(1 = MastersTests.Count("SELECT COUNT(*) FROM USACoursePart WHERE CourseId=2 AND PartId=" & gcnstPart1Id), NoErrors())
    End Sub

    <Fact>
    Public Sub CourseSubjectAssessment_SetsAnAssessmentTypeWithItsWeightage()
        TestData.StartPatched()
        ' Level 2 stops at the course subject, so the assessment type chosen here is not yet
        ' linked; saving should store weightage 40.
        AddSettings(2)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubjectAssessment)
        PickValue(f.cboSection, 1)
        PickValue(f.cboCourse, 1)
        PickValue(f.cboPart, gcnstPart1Id)
        PickValue(f.cboSubject, SubjectId)
        PickValue(f.cboAssessment, AssessmentId)
        f.txtWeightage.Text = "40" : f.txtOrder.Text = "2"
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(1 = MastersTests.Count("SELECT COUNT(*) FROM USACourseSubjectAssessment WHERE CourseSubjectId=801 AND AssessmentId=801 AND Weightage=40"), NoErrors())
    End Sub

    <Fact>
    Public Sub CourseSubjectAssessment_EditShowsTheOrderOfATypeWithoutWeightage()
        TestData.StartPatched()
        AddSettings(3)
        ' Weightage 0 with order 3 is the case checked: after the double-click on cell 7 of row
        ' 801, txtOrder must show 3.
        Exec("UPDATE USACourseSubjectAssessment SET Weightage=0, AssessmentOrder=3 WHERE CourseSubjectAssessmentId=?", CsaId)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubjectAssessment)
        f.dgvCourseSubjectAssmnt.CurrentCell = f.dgvCourseSubjectAssmnt.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = CStr(CsaId)).Cells(7)
        GetType(frmCourseSubjectAssessment).GetMethod("dgvCourseSubjectAssmnt_CellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.dgvCourseSubjectAssmnt, New DataGridViewCellEventArgs(7, f.dgvCourseSubjectAssmnt.CurrentCell.RowIndex)})
        Dim shown = f.txtOrder.Text
        f.Close()
        Assert.True("3" = shown, NoErrors())
    End Sub

    <Fact>
    Public Sub CourseSubjectTrial_AddsAnAssessmentOfATermWithItsMaxMark()
        TestData.StartPatched()
        ' Level 3 supplies course subject assessment 801 but no trial row, so saving should add
        ' one with max mark 25.
        AddSettings(3)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubjectTrial)
        PickValue(f.cboSection, 1)
        PickValue(f.cboCourse, 1)
        PickValue(f.cboPart, gcnstPart1Id)
        PickValue(f.cboSubject, SubjectId)
        PickValue(f.cboAssessment, AssessmentId)
        PickValue(f.cboTerm, TermId)
        PickValue(f.cboTrial, TrialId)
        f.txtMaxMark.Text = "25"
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(1 = MastersTests.Count("SELECT COUNT(*) FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=801 AND TermId=801 AND TrialId=801 AND MaxMark=25"), NoErrors())
    End Sub

    <Fact>
    Public Sub CourseSubjectTrial_AsksForTheMaxMarkOnPart2WithAnOrder()
        TestData.StartPatched()
        ' Level 0 plus AddPart2Subject and assessment row 811 link the subject to Part 2 only. An
        ' order is filled in but the max mark is empty, so Save must show "Enter Max.Mark" and
        ' store no trial row for 811.
        AddSettings(0)
        AddPart2Subject()
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (811, 802, ?, 100, 1, 'Y')", AssessmentId)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmCourseSubjectTrial)
        PickValue(f.cboSection, 1)
        PickValue(f.cboCourse, 1)
        PickValue(f.cboPart, gcnstPart2Id)
        PickValue(f.cboSubject, SubjectId)
        PickValue(f.cboAssessment, AssessmentId)
        PickValue(f.cboTerm, TermId)
        PickValue(f.cboTrial, TrialId)
        f.txtOrder.Text = "1" : f.txtMaxMark.Text = ""
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(Saw("Enter Max.Mark"), NoErrors())
        Assert.Equal(0, MastersTests.Count("SELECT COUNT(*) FROM USACourseSubjectTrial WHERE CourseSubjectAssessmentId=811"))
    End Sub

    <Fact>
    Public Sub SetAssessmentTypeOrder_SavesTheOrderForTheCourse()
        TestData.StartPatched()
        ' Level 3 stores assessment row 801 with weightage 100 and order 1. Saving for the course
        ' must change that same row to weightage 60 and order 3.
        AddSettings(3)
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmSetAssessmentTypeOrder)
        PickValue(f.cboSection, 1)
        PickValue(f.cboCourse, 1)
        PickValue(f.cboAssessment, AssessmentId)
        f.txtWeightage.Text = "60" : f.txtOrder.Text = "3"
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(1 = MastersTests.Count("SELECT COUNT(*) FROM USACourseSubjectAssessment WHERE CourseSubjectAssessmentId=801 AND AssessmentOrder=3 AND Weightage=60"), NoErrors())
    End Sub
End Class
