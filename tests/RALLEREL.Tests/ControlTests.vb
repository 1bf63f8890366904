Imports RALLEREL
Imports Xunit

''' <summary>
''' Control, utilities, exchange: each job through its form's own buttons, behind the
''' licence check (TestData.StartBehindLicenceCheck, then the patch for the USA* tables). Each test
''' adds its own course, division, two students, a teacher and one subject with an assessment.
''' </summary>
Public Class ControlTests
    Implements IDisposable
    ''' <summary>
    ''' Ids sit in the 801/802 range. TeacherId 802 is the Users row's UserID and SubSubjectId 802
    ''' is the SubjectId of "Reading"; neither is a course subject id.
    ''' </summary>
    Const CourseId As Integer = 801, DivisionId As Integer = 801, CoursePartId As Integer = 801
    Const CourseSubjectId As Integer = 801, TermId As Integer = 801, TrialId As Integer = 801
    Const CourseSubjectTrialId As Integer = 801, TeacherId As Integer = 802, SubSubjectId As Integer = 802

    ' The program's own OleDb replacement, reached late-bound (its type names clash with System.Data's here).
    Private Shared Sub Exec(ByVal con As Object, ByVal sql As String, ByVal ParamArray values() As Object)
        ' Placeholders are positional "?" marks, so values must come in the same order as the
        ' question marks in the SQL.
        Dim cmd As Object = con.CreateCommand()
        cmd.CommandText = sql
        For Each v As Object In values
            ' The name uses the count before the add, so the first parameter is p0, the next p1.
            cmd.Parameters.AddWithValue("p" & cmd.Parameters.Count, v)
        Next
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, so it still fires while a button click is
    ''' blocked inside a dialog. WithEvents makes the Handles clause attach to each new instance
    ''' assigned here.
    ''' </summary>
    Private WithEvents pickerTimer As Timer
    ''' <summary>
    ''' The admission number the picker is answered with. The export tests set it to 0.
    ''' </summary>
    Private pickId As Long

    ''' <summary>
    ''' xUnit makes a new instance per test and disposes it afterwards, so a timer started by one
    ''' test stops with it. Either timer may never have been created.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If pickerTimer IsNot Nothing Then pickerTimer.Dispose()
        If dialogTimer IsNot Nothing Then dialogTimer.Dispose()
    End Sub

    ''' <summary>Answers the student picker (frmSelect) by double-clicking the row of pickId.</summary>
    Private Sub pickerTimer_Tick(sender As Object, e As EventArgs) Handles pickerTimer.Tick
        ' The open forms are copied to a list first, since cancelling or closing a form during the
        ' loop changes Application.OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' The save dialog after an export is cancelled: the sheet is then read from its temporary copy.
            If f.Visible AndAlso f.GetType().FullName.Contains("CommonDialog") Then f.DialogResult = DialogResult.Cancel
            Dim p = TryCast(f, frmSelect)
            If p IsNot Nothing AndAlso p.Visible Then
                For Each r As DataGridViewRow In p.dgdSelect.Rows
                    ' Val reads the first cell as a number, so the row is found whatever type the
                    ' grid holds the admission number in.
                    If Val(r.Cells(0).Value) = pickId Then
                        ' The grid's private double-click handler is invoked by reflection with
                        ' column 0 and the row's index, the same path a user's double-click takes
                        ' to return the student.
                        p.GetType().GetMethod("dgdSelect_CellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(p, {p.dgdSelect, New DataGridViewCellEventArgs(0, r.Index)})
                        ' Exit For leaves only the row loop; the timer keeps ticking until
                        ' Dispose.
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>Opens a screen as its MainMenu handler does.</summary>
    Private Shared Function Open(Of T As Form)(ByVal frm As T) As T
        ' MainMenu is shown once so it can be the MDI parent. Later calls find it visible and only
        ' attach the new form to it.
        If Not Global.RALLEREL.My.MyProject.Forms.MainMenu.Visible Then Global.RALLEREL.My.MyProject.Forms.MainMenu.Show()
        frm.MdiParent = Global.RALLEREL.My.MyProject.Forms.MainMenu
        ' Show rather than ShowDialog, so Open returns at once and the test drives the form
        ' directly.
        frm.Show()
        Return frm
    End Function

    ''' <summary>Reads back, through the Excel stand-in, a workbook the program saved in the run folder (where its C:\ paths go).</summary>
    Private Shared Function ReadSheet(ByVal fileName As String) As Microsoft.Office.Interop.Excel.Worksheet
        Dim app As New Microsoft.Office.Interop.Excel.Application
        ' Searches RunFolder and its subfolders with a wildcard pattern. Single throws unless
        ' exactly one file matches, so an output name must be unique there. Only the first
        ' worksheet is returned.
        Return app.Workbooks.Open(IO.Directory.GetFiles(RunFolder, fileName, IO.SearchOption.AllDirectories).Single()).Worksheets(1)
    End Function

    Private Sub AnswerPickerWith(ByVal id As Long)
        ' Set before the timer starts, so the first tick already looks for the right row.
        pickId = id
        ' Ticks every 100 ms. The picker or save dialog appears after the test's click, and a
        ' later tick answers it.
        pickerTimer = New Timer With {.Interval = 100}
        pickerTimer.Start()
    End Sub

    ''' <summary>A trial mark of 18 for each student, entered by the teacher.</summary>
    Private Shared Sub AddTrialMarks()
        ' Header 1 ties trial 801 of course subject 801 to term 801. The marks below hang off it
        ' by TrialEntryId 1.
        Exec(conSchool, "INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 1, CourseSubjectTrialId, CourseSubjectId, TermId)
        ' Recorded as entered today by TeacherId for division 801.
        Exec(conSchool, "INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate) VALUES (?,?,?,?,?)", 1, 1, DivisionId, TeacherId, Date.Today)
        ' Anu (8001) gets 18 of the trial's maximum 25, present.
        Exec(conSchool, "INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (?,?,?,?,?)", 1, 1, 8001, 18, "P")
        Exec(conSchool, "INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (?,?,?,?,?)", 2, 1, 8002, 18, "P")
    End Sub

    ''' <summary>A third student, Cini, and a second subject, Maths (course subject 802), with its own promotion assessment and trial.</summary>
    Private Shared Sub AddCiniAndMaths()
        ' Cini joins the same course and division with class number 3.
        Exec(conSchool, "INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 8003, "8003", "Cini", 3, CourseId, DivisionId, False)
        Exec(conSchool, "INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 803, "Maths", "MAT", "N")
        ' Course subject 802 sits under the same course part, for subject master 803, second in
        ' order.
        Exec(conSchool, "INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 802, CoursePartId, 803, 2, "Y")
        ' It reuses assessment master 801 through its own course-subject-assessment row 802, which
        ' counts for promotion.
        Exec(conSchool, "INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 802, 802, 801, 100, 1, "Y")
        ' Trial row 802 uses the same term and trial as the fixture's subject and is also out of
        ' 25.
        Exec(conSchool, "INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", 802, 802, TermId, TrialId, 1, 25)
    End Sub

    ''' <summary>A second assessment of the fixture's subject that also counts for promotion.</summary>
    Private Shared Sub AddSecondPromotionAssessment()
        ' Row 803 puts assessment 801 on course subject 801 a second time, at order 2 with
        ' weightage 100, so that subject has two promotion assessments.
        Exec(conSchool, "INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 803, CourseSubjectId, 801, 100, 2, "Y")
    End Sub

    Private Shared Function Count(ByVal sql As String) As Integer
        ' Returns the first column of the first row, converted implicitly to Integer. It is meant
        ' for COUNT(*) queries, which always return one row.
        Return getDataTable(sql, conSchool).Rows(0)(0)
    End Function

    Private Shared Sub Start()
        ' Order matters: the licence start comes first, then the patch that adds the USA* tables,
        ' and only then can the inserts below run.
        StartBehindLicenceCheck()
        Global.RALLEREL.My.MyProject.Forms.frmPatch.runPatch()
        ' Cleared after the start and patch, so each test's assertions see only the messages its
        ' own steps raise.
        Messages.Clear()
        ' The teacher is a Users row on conReg with password "t" stored through Encrypt and power
        ' id 2. The forms list it by UserID 802.
        Exec(conReg, "INSERT INTO Users (UserID, Name, UPassword, UserPowerID, StDefault) VALUES (?,?,?,?,?)", TeacherId, "teacher", Encrypt("t"), 2, False)
        Exec(conSchool, "INSERT INTO Courses (CourseID, Description, CourseOrder) VALUES (?,?,?)", CourseId, "Test Course", 1)
        Exec(conSchool, "INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (?,?,?,?)", DivisionId, CourseId, "A", 1)
        ' Anu 8001 and Biju 8002 are in classes 1 and 2. AdmissionNoActual is the same number as
        ' text.
        For Each s In {New Object() {8001, "Anu", 1}, New Object() {8002, "Biju", 2}}
            Exec(conSchool, "INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", s(0), CStr(s(0)), s(1), s(2), CourseId, DivisionId, False)
        Next
        Exec(conSchool, "INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 801, "Test Scale")
        ' Scale 801 has A 8011 for 50-100 % (2 points) and B 8012 for 0-49 % (1 point). The tests
        ' reuse these ids as term grades.
        Exec(conSchool, "INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 8011, 1, "A", 801, 2, 50, 100)
        Exec(conSchool, "INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 8012, 2, "B", 801, 1, 0, 49)
        ' Part 1 of course 801 is graded on scale 801 with entry method "M"; course subject 801
        ' belongs to it.
        Exec(conSchool, "INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", CoursePartId, CourseId, CInt(gcnstPart1Id), 801, "M")
        Exec(conSchool, "INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 801, "Test Subject", "TST", "N")
        ' Reading (802) gets only a subject master row here. It becomes a sub-subject only where a
        ' test adds a USACourseSubSubjectTrial row for it.
        Exec(conSchool, "INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", SubSubjectId, "Reading", "RD", "N")
        Exec(conSchool, "INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", CourseSubjectId, CoursePartId, 801, 1, "Y")
        Exec(conSchool, "INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (?,?,?,?)", 801, "Test Assessment", "TA", "I")
        ' Row 801 links course subject 801 to assessment 801 at full weightage and counts for
        ' promotion.
        Exec(conSchool, "INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 801, CourseSubjectId, 801, 100, 1, "Y")
        Exec(conSchool, "INSERT INTO USATermMaster (TermId, TermName, TermOrder) VALUES (?,?,?)", TermId, "Test Term", 1)
        Exec(conSchool, "INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (?,?,?)", TrialId, "Unit Test 1", 801)
        ' Trial 801 of that assessment in term 801 is out of 25. The 18s of AddTrialMarks are
        ' marks on this trial.
        Exec(conSchool, "INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", CourseSubjectTrialId, 801, TermId, TrialId, 1, 25)
    End Sub

    Private Shared Sub Pick(ByVal frm As Form, ByVal cbo As ComboBox, ByVal id As Integer)
        ' Focus moves to the combo before the value changes, as with a user pick.
        frm.ActiveControl = cbo
        ' Unlike CardClass.Choose, this sets SelectedValue directly, so the combo's ValueMember
        ' column must hold the id.
        cbo.SelectedValue = id
    End Sub

    <Fact>
    Public Sub UserwiseAllotment_AllotsTheTickedSubjectToTheUser()
        Start()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmUserwiseMarkEntryControlSystem)
        ' User, course and division are picked in that order, as the user works the screen.
        Pick(frm, frm.cboUser, TeacherId)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboDivision, DivisionId)
        ' Item 0 is Test Subject, the course's only subject in this test.
        frm.chkLstSubjects.SetItemChecked(0, True)
        frm.btnAllot.PerformClick()
        frm.Close()
        ' Exactly one allotment row must exist for this teacher, course subject and division.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAUserPower WHERE UserId=" & TeacherId & " AND CourseSubjectId=" & CourseSubjectId & " AND DivisionId=" & DivisionId))
        Assert.Contains("Successfully Allotted", Messages)
    End Sub

    <Fact>
    Public Sub UserwiseSubSubjectAllotment_AllotsTheTickedSubSubjectToTheUser()
        Start()
        ' Sub-subject trial 801 makes Reading, worth 10 at most, a sub-subject of course subject
        ' 801's trial.
        Exec(conSchool, "INSERT INTO USACourseSubSubjectTrial (CourseSubSubjectTrialId, CourseSubjectTrialId, CourseSubjectId, SubjectId, MaxScore) VALUES (?,?,?,?,?)", 801, CourseSubjectTrialId, CourseSubjectId, SubSubjectId, 10)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmUserwiseSubSubjectAllotment)
        Pick(frm, frm.cboUser, TeacherId)
        Pick(frm, frm.cboCourse, CourseId)
        ' Ticks the first node three levels down the tree, which with this fixture leads to
        ' Reading, as the grid check below shows.
        frm.tvAvoidStructure.Nodes(0).Nodes(0).Nodes(0).Checked = True
        frm.btnAllot.PerformClick()
        ' Column 6 of the grid is read before Close, while the form still exists.
        Dim shown As String = CStr(frm.dgvUserPower.Rows(0).Cells(6).Value)
        frm.Close()
        ' Exactly the one success message is expected, so no warning was raised on the way.
        Assert.Equal({"Successfully Allotted"}, Messages.ToArray())
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAUserPowerSubSubject WHERE UserId=" & TeacherId & " AND CourseSubjectId=" & CourseSubjectId & " AND DivisionId=" & DivisionId & " AND SubjectId=" & SubSubjectId))
        Assert.Equal("Reading", shown)
    End Sub

    Private WithEvents dialogTimer As Timer
    ''' <summary>
    ''' Names are kept in the order the dialogs were closed, which the final assertion checks.
    ''' </summary>
    Private ReadOnly dialogsShown As New List(Of String)

    ''' <summary>Records and closes each screen the control system opens as a dialog.</summary>
    Private Sub dialogTimer_Tick(sender As Object, e As EventArgs) Handles dialogTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            ' Only visible modal forms whose names start with "frm" are closed. MainMenu and the
            ' MDI children are opened with Show, so they stay.
            If f.Visible AndAlso f.Modal AndAlso f.Name.StartsWith("frm") Then
                dialogsShown.Add(f.Name)
                ' Closing the dialog lets the blocked PerformClick return, so the test goes on to
                ' its next click.
                f.Close()
            End If
        Next
    End Sub

    <Fact>
    Public Sub MarkEntryControlSystem_SavesItsSwitchesAndOpensTheLockingScreenTheyChoose()
        Start()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmMarkEntryControlSystem)
        ' Allotment stays disabled until the user-wise switch is ticked.
        Assert.False(frm.btnUserWiseAllotment.Enabled)
        frm.chkUserwiseMrkEntryAlotment.Checked = True
        frm.chkDatewiseLocking.Checked = True
        ' The switches are saved to conReg's parameters as soon as they are ticked, with no save
        ' button; "1" means on.
        Assert.Equal("1", getParams("USA_USER_POWER_SUBJECTS", conReg))
        Assert.Equal("1", getParams("USA_Datewise_Locking", conReg))
        Assert.True(frm.btnUserWiseAllotment.Enabled AndAlso frm.btnUserwiseSubSubjectAllotment.Enabled AndAlso frm.btnDatewiseSubSubjectLocking.Enabled)
        ' Each of the four clicks below opens a modal screen, so the timer must run before the
        ' first one.
        dialogTimer = New Timer With {.Interval = 100}
        dialogTimer.Start()
        ' With date-wise locking on, this button opens frmDatewiseLocking. After the switch is
        ' cleared, the same button opens frmMarkEntryLocking, as the expected list shows.
        frm.btnMarkEntryLocking.PerformClick()
        frm.btnDatewiseSubSubjectLocking.PerformClick()
        frm.btnUserwiseSubSubjectAllotment.PerformClick()
        ' Clearing the switch writes "0" at once.
        frm.chkDatewiseLocking.Checked = False
        frm.btnMarkEntryLocking.PerformClick()
        frm.Close()
        dialogTimer.Dispose()
        Assert.Equal("0", getParams("USA_Datewise_Locking", conReg))
        Assert.Equal({"frmDatewiseLocking", "frmDatewiseSubSubjectLocking", "frmUserwiseSubSubjectAllotment", "frmMarkEntryLocking"}, dialogsShown.ToArray())
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub DatewiseSubSubjectLocking_LocksAndUnlocksFromTheDate()
        Start()
        ' Reading becomes a sub-subject of the trial, as in the allotment test.
        Exec(conSchool, "INSERT INTO USACourseSubSubjectTrial (CourseSubSubjectTrialId, CourseSubjectTrialId, CourseSubjectId, SubjectId, MaxScore) VALUES (?,?,?,?,?)", 801, CourseSubjectTrialId, CourseSubjectId, SubSubjectId, 10)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmDatewiseSubSubjectLocking)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboDivision, DivisionId)
        ' A fixed past date is entered as the lock date.
        frm.dtpDate.Value = New Date(2020, 1, 15)
        frm.chkLstSubSubjects.SetItemChecked(0, True)
        ' Locking writes a USAUserPowerFinal row for division 801 and a Reading row marked
        ' Finalised 'Y'.
        frm.btnLock.PerformClick()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId WHERE USAUserPowerFinal.DivisionId=" & DivisionId & " AND USAUserPowerFinalSubSubject.SubSubjectId=" & SubSubjectId & " AND USAUserPowerFinalSubSubject.Finalised='Y'"))
        Assert.Equal(1, frm.dgvLocked.Rows.Count)
        ' The sub-subject is ticked again before unlocking, the same way it was for locking.
        frm.chkLstSubSubjects.SetItemChecked(0, True)
        frm.btnUnlock.PerformClick()
        frm.Close()
        ' No sub-subject lock rows are left anywhere in the table.
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USAUserPowerFinalSubSubject"))
    End Sub

    <Fact>
    Public Sub GeneratePoints_SumsTheTermGradePointsPerStudent()
        Start()
        ' Anu's term grade is A 8011 (2 points) at 20 of 25. Biju's is B 8012 (1 point) at 10 of
        ' 25.
        Exec(conSchool, "INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", 1, CourseSubjectId, 8001)
        Exec(conSchool, "INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", 2, CourseSubjectId, 8002)
        Exec(conSchool, "INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, TermMark, TermMaxMark, TermGradeId) VALUES (?,?,?,?,?,?)", 1, 1, TermId, 20, 25, 8011)
        Exec(conSchool, "INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, TermMark, TermMaxMark, TermGradeId) VALUES (?,?,?,?,?,?)", 2, 2, TermId, 10, 25, 8012)
        ' With a second promotion assessment on the same subject, Anu's points must stay 2, not 4,
        ' so the sum counts the subject's term grade once per student rather than once per
        ' assessment.
        AddSecondPromotionAssessment()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmGenaratePoints)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboTerm, TermId)
        frm.btnGenerate.PerformClick()
        ' The grid's DataTable is kept before Close, and the assertions read it afterwards.
        Dim dt = CType(frm.dgvPoints.DataSource, DataTable)
        frm.Close()
        Assert.Equal(2, dt.Rows.Count)
        ' Anu comes first with 2.0 points; Biju follows with 1.0.
        Assert.Equal("Anu", CStr(dt.Rows(0)("Name")))
        Assert.Equal(2.0, CDbl(dt.Rows(0)("Points")))
        Assert.Equal(1.0, CDbl(dt.Rows(1)("Points")))
    End Sub
    Private Shared Function Locks() As Integer
        ' Counts finalised lock rows for trial 801 in division 801: 1 after locking, 0 after
        ' unlocking.
        Return Count("SELECT COUNT(*) FROM USAUserPowerFinal WHERE CourseSubjectTrialId=" & CourseSubjectTrialId & " AND DivisionId=" & DivisionId & " AND Finalised='Y'")
    End Function

    <Fact>
    Public Sub MarkEntryLocking_LocksAndUnlocksTheSubjectOfTheDivision()
        Start()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmMarkEntryLocking)
        ' Course, assessment, term, trial, division and subject are picked in the screen's
        ' top-down order.
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboAssessment, 801)
        Pick(frm, frm.cboTerm, TermId)
        Pick(frm, frm.cboTrial, TrialId)
        Pick(frm, frm.cboDivision, DivisionId)
        Pick(frm, frm.cboSubject, CourseSubjectId)
        frm.btnLock.PerformClick()
        Assert.Equal(1, Locks())
        ' Column 4 of the first grid row shows the status just written.
        Assert.Equal("Locked", CStr(frm.dgvMarkEntryLocking.Rows(0).Cells(4).Value))
        frm.btnUnlock.PerformClick()
        frm.Close()
        Assert.Equal(0, Locks())
        ' Confirmations starting with "Are you sure" are allowed in Messages; any other message
        ' fails the test.
        Assert.Empty(Messages.Where(Function(m) Not m.StartsWith("Are you sure")))
    End Sub

    <Fact>
    Public Sub MultipleCourseLocking_LocksFromADateAndUnlocks()
        Start()
        ' The default instance is taken without Open, so its mode can be set before it is shown.
        Dim frm = Global.RALLEREL.My.MyProject.Forms.frmMultipleCourseLocking
        ' The mode is set first; Open then shows the form as the date-wise locking variant.
        frm.FrmName("frmDatewiseLocking")
        Open(frm)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboAssessment, 801)
        Pick(frm, frm.cboTerm, TermId)
        Pick(frm, frm.cboTrial, TrialId)
        ' The lock date is three days ahead and is compared below by its date part only.
        frm.dtpDate.Value = Date.Today.AddDays(3)
        frm.btnLock.PerformClick()
        Assert.Contains("Locked successfully", Messages)
        Assert.Equal(1, Locks())
        ' LockDate is read back and cut to its date, so any time part stored with it doesn't
        ' matter.
        Assert.Equal(Date.Today.AddDays(3), CDate(getDataTable("SELECT LockDate FROM USAUserPowerFinal", conSchool).Rows(0)(0)).Date)
        ' The four lists are picked again before unlocking.
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboAssessment, 801)
        Pick(frm, frm.cboTerm, TermId)
        Pick(frm, frm.cboTrial, TrialId)
        frm.btnUnlock.PerformClick()
        frm.Close()
        Assert.Contains("Unlocked successfully", Messages)
        Assert.Equal(0, Locks())
    End Sub
    <Fact>
    Public Sub DatewiseLocking_LocksTheTickedSubjectFromTheDateAndUnlocks()
        Start()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmDatewiseLocking)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboDivision, DivisionId)
        Pick(frm, frm.cboAssessment, 801)
        Pick(frm, frm.cboTerm, TermId)
        Pick(frm, frm.cboTrial, TrialId)
        ' Ticks the first top-level node of the tree as the subject to lock.
        frm.tvAvoidStructure.Nodes(0).Checked = True
        ' Two days ahead, unlike the three days of the multiple-course test.
        frm.dtpDate.Value = Date.Today.AddDays(2)
        frm.btnLock.PerformClick()
        Assert.Equal(1, Locks())
        Assert.Equal(Date.Today.AddDays(2), CDate(getDataTable("SELECT LockDate FROM USAUserPowerFinal", conSchool).Rows(0)(0)).Date)
        ' Ticked again before unlocking.
        frm.tvAvoidStructure.Nodes(0).Checked = True
        frm.btnUnlock.PerformClick()
        frm.Close()
        Assert.Equal(0, Locks())
        Assert.Empty(Messages.Where(Function(m) Not m.StartsWith("Are you sure")))
    End Sub

    <Fact>
    Public Sub DeleteStudent_RemovesThePickedStudentsMarksOnly()
        Start()
        AddTrialMarks()
        ' An option row for Anu shows whether the delete reaches USAStudentOptions as well as
        ' marks.
        Exec(conSchool, "INSERT INTO USAStudentOptions (OptionId, AdmissionNo, CourseSubjectId, SubjectId) VALUES (?,?,?,?)", 1, 8001, CourseSubjectId, SubSubjectId)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmDeleteStudentFromRALLEREL)
        ' The picker answer is armed before the popup click, because the click does not return
        ' until a student is chosen.
        AnswerPickerWith(8001)
        frm.btnPopupStudent.PerformClick()
        ' The popup filled the name from the picked row, 8001.
        Assert.Equal("Anu", frm.txtStudName.Text)
        frm.btnDelete.PerformClick()
        frm.Close()
        Assert.Contains("Deleted Successfully", Messages)
        ' Anu's marks and option must be gone, while Biju's mark and the shared header row 1 must
        ' remain.
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USATrialMarkEntryDet WHERE AdmissionNo=8001"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USAStudentOptions"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USATrialMarkEntryDet WHERE AdmissionNo=8002"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USATrialMarkEntry"))
    End Sub

    <Fact>
    Public Sub DeleteMarkEntry_RemovesTheSubjectsTrialMarksOnly()
        Start()
        AddTrialMarks()
        AddCiniAndMaths()
        ' Header 2 is for Maths' trial 802. Its detail ids 8001-8003 don't collide with details 1
        ' and 2 of header 1.
        Exec(conSchool, "INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 2, 802, 802, TermId)
        For Each adm In {8001, 8002, 8003}
            Exec(conSchool, "INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, Attendance) VALUES (?,?,?,?,?)", adm, 2, adm, 20, "P")
        Next
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmDeleteMarkEntry)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboPart, CInt(gcnstPart1Id))
        ' Only the fixture's subject 801 is picked; Maths must be untouched.
        Pick(frm, frm.cboSubject, 801)
        frm.btnDelete.PerformClick()
        frm.Close()
        Assert.Contains("Deleted Successfully", Messages)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USATrialMarkEntryDet WHERE TrialEntryId=1"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USATrialMarkEntry WHERE TrialEntryId=1"))
        ' The trial setting itself survives; only the mark entry goes.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USACourseSubjectTrial WHERE CourseSubjectTrialId=" & CourseSubjectTrialId))
        ' Maths keeps its header and its three marks.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USATrialMarkEntry WHERE TrialEntryId=2"))
        Assert.Equal(3, Count("SELECT COUNT(*) FROM USATrialMarkEntryDet WHERE TrialEntryId=2"))
    End Sub

    <Fact>
    Public Sub DeleteSettings_AsksForTheMarkEntryTickThenRemovesSettingsAndMarks()
        Start()
        AddTrialMarks()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmDeleteSettings)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboPart, CInt(gcnstPart1Id))
        Pick(frm, frm.cboSubject, 801)
        ' The first click, without the mark-entry tick, is refused with a message and deletes
        ' nothing, as the count of 2 marks shows.
        frm.btnDelete.PerformClick()
        Assert.Contains("Select 'Delete Mark entry details'", Messages)
        Assert.Equal(2, Count("SELECT COUNT(*) FROM USATrialMarkEntryDet"))
        ' With the tick, the same click removes the marks and the subject's assessments but keeps
        ' the course subject.
        frm.chkbxMarkEntryDelete.Checked = True
        frm.btnDelete.PerformClick()
        frm.Close()
        Assert.Contains("Deleted Successfully", Messages)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USATrialMarkEntryDet"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USACourseSubjectAssessment WHERE CourseSubjectId=" & CourseSubjectId))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USACourseSubject WHERE CourseSubjectId=" & CourseSubjectId))
    End Sub

    <Fact>
    Public Sub DeleteSubjects_RemovesTheCourseSubjectWithItsMarks()
        Start()
        AddTrialMarks()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmDeleteSubjects)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboPart, CInt(gcnstPart1Id))
        Pick(frm, frm.cboSubject, CourseSubjectId)
        frm.btnDelete.PerformClick()
        frm.Close()
        Assert.Contains("Deleted Successfully", Messages)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USATrialMarkEntryDet"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USACourseSubject WHERE CourseSubjectId=" & CourseSubjectId))
        ' The subject master row stays; only the course's use of it goes.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USASubjectMaster WHERE SubjectId=801"))
    End Sub

    <Fact>
    Public Sub DeleteSubjects_KeepsTheCoursesPeriodicSettingsWhileAnotherSubjectRemains()
        Start()
        AddCiniAndMaths()
        ' Periodic group 901 for course 801 in term 801, with a detail converting trial 801 to 25.
        ' Both rows belong to the course, not to a subject.
        Exec(conSchool, "INSERT INTO USAPeriodicAssessment (PeriodicAssessmentId, PeriodicAssessment, PromotionBased) VALUES (?,?,?)", 901, "Test Group", "Y")
        Exec(conSchool, "INSERT INTO USACoursePeriodicAssessment (CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder, AssessmentId) VALUES (?,?,?,?,?,?)", 901, CourseId, TermId, 901, 1, 801)
        Exec(conSchool, "INSERT INTO USACoursePeriodicAssessmentDet (CoursePeriodicDetId, CoursePeriodicId, TrialId, ConvertScore, ConvertFunction) VALUES (?,?,?,?,?)", 901, 901, TrialId, 25, "A")
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmDeleteSubjects)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboPart, CInt(gcnstPart1Id))
        Pick(frm, frm.cboSubject, CourseSubjectId)
        frm.btnDelete.PerformClick()
        frm.Close()
        Assert.Contains("Deleted Successfully", Messages)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USACourseSubject WHERE CourseSubjectId=" & CourseSubjectId))
        ' Maths still uses the course's periodic settings.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USACoursePeriodicAssessment WHERE CourseId=" & CourseId))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USACoursePeriodicAssessmentDet WHERE CoursePeriodicId=901"))
    End Sub

    <Fact>
    Public Sub DeleteTransaction_RemovesTheCoursesMarksAndSettings()
        Start()
        AddTrialMarks()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmDeleteTransaction)
        Pick(frm, frm.cboCourse, CourseId)
        frm.btnDelete.PerformClick()
        frm.Close()
        Assert.Contains("Deleted Successfully", Messages)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USATrialMarkEntryDet"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USACoursePart WHERE CourseId=" & CourseId))
        ' The course's students stay; only marks and settings go.
        Assert.Equal(2, Count("SELECT COUNT(*) FROM Students WHERE CourseID=" & CourseId))
        ' USACoursePart still has rows afterwards, so the delete is limited to the course rather
        ' than the whole table.
        Assert.True(Count("SELECT COUNT(*) FROM USACoursePart") > 0)
    End Sub

    <Fact>
    Public Sub RankGeneration_RanksTheStudentsByTheirAssessmentMarks()
        Start()
        AddTrialMarks()
        ' Anu has 15 of 25 (60 %) and Biju 20 of 25 (80 %).
        Exec(conSchool, "UPDATE USATrialMarkEntryDet SET Mark=?, MarkInPer=? WHERE AdmissionNo=?", 15, 60, 8001)
        Exec(conSchool, "UPDATE USATrialMarkEntryDet SET Mark=?, MarkInPer=? WHERE AdmissionNo=?", 20, 80, 8002)
        ' A promotion setting with method 1 is added for the course before ranking.
        Exec(conSchool, "INSERT INTO USACoursePromotionSetting (PromotionSettingId, CourseId, PromotionMethod) VALUES (?,?,?)", 801, CourseId, 1)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmRankGeneration)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboTerm, TermId)
        ' The assessment-type list is picked by trial id.
        Pick(frm, frm.CboAssessType, TrialId)
        frm.btnGenerate.PerformClick()
        Assert.Equal({"Successfully generated"}, Messages.ToArray())
        Dim dt = getDataTable("SELECT AdmissionNo, DivisionRank, CourseRank FROM USATrialRankList WHERE TrialId=" & TrialId & " ORDER BY AdmissionNo", conSchool)
        Assert.Equal(2, dt.Rows.Count)
        ' Rows are sorted by AdmissionNo: Anu (row 0) ranks 2 and Biju (row 1) ranks 1 in the
        ' course, and Biju is 1 in the division too.
        Assert.Equal(2, CInt(dt.Rows(0)("CourseRank")))
        Assert.Equal(1, CInt(dt.Rows(1)("CourseRank")))
        Assert.Equal(1, CInt(dt.Rows(1)("DivisionRank")))
        ' One detail row per student.
        Assert.Equal(2, Count("SELECT COUNT(*) FROM USATrialRankListDet"))
        ' Term and type are picked again before the rank list is deleted.
        Pick(frm, frm.cboTerm, TermId)
        Pick(frm, frm.CboAssessType, TrialId)
        frm.btnDelete.PerformClick()
        frm.Close()
        Assert.Contains("Deleted Successfully", Messages)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USATrialRankList"))
    End Sub

    <Fact>
    Public Sub RankGeneration_RanksTheTermByTheTermTotals()
        Start()
        AddCiniAndMaths()
        AddSecondPromotionAssessment()
        Exec(conSchool, "INSERT INTO USACoursePromotionSetting (PromotionSettingId, CourseId, PromotionMethod) VALUES (?,?,?)", 801, CourseId, 1)
        ' Term marks (the fixture's subject + Maths): Anu 30+40=70, Biju 40+25=65, Cini 20+48=68.
        For Each m In {New Integer() {8001, 30, 40}, New Integer() {8002, 40, 25}, New Integer() {8003, 20, 48}}
            For s = 0 To 1
                ' FinalIds such as 80010 and 80011 keep each student's two subjects apart.
                ' CourseSubjectId + s is 801, then 802.
                Dim id = m(0) * 10 + s
                Exec(conSchool, "INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", id, CourseSubjectId + s, m(0))
                ' Every mark is out of 50 with grade A, so nobody fails and the totals alone
                ' decide: 70, 68, 65 gives Anu, Cini, Biju.
                Exec(conSchool, "INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, TermMark, TermMaxMark, TermGradeId) VALUES (?,?,?,?,?,?)", id, id, TermId, m(s + 1), 50, 8011)
            Next
        Next
        GenerateTermRanks()
        Dim dt = getDataTable("SELECT AdmissionNo FROM USATermRankList WHERE TermId=" & TermId & " ORDER BY CourseRank", conSchool)
        Assert.Equal({8001, 8003, 8002}, dt.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("AdmissionNo"))).ToArray())
    End Sub

    ''' <summary>Generates the term's rank list of the fixture's course as the user does.</summary>
    Private Shared Sub GenerateTermRanks()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmRankGeneration)
        ' Term mode is set before the picks.
        frm.rbnTerm.Checked = True
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboTerm, TermId)
        frm.btnGenerate.PerformClick()
        frm.Close()
        ' Messages must hold exactly the success message, so this runs once per test after Start
        ' has cleared them.
        Assert.Equal({"Successfully generated"}, Messages.ToArray())
    End Sub

    ''' <summary>Term rank run on the fixture's subject alone: marks out of 50 with the given term grades.</summary>
    Private Shared Function RankTerm(ByVal ParamArray marks()() As Integer) As DataTable
        Exec(conSchool, "INSERT INTO USACoursePromotionSetting (PromotionSettingId, CourseId, PromotionMethod) VALUES (?,?,?)", 801, CourseId, 1)
        ' Each row holds admission number, mark out of 50 and term grade. The admission number
        ' doubles as FinalId and FinalTermId.
        For Each m In marks
            Exec(conSchool, "INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", m(0), CourseSubjectId, m(0))
            Exec(conSchool, "INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, TermMark, TermMaxMark, TermGradeId) VALUES (?,?,?,?,?,?)", m(0), m(0), TermId, m(1), 50, m(2))
        Next
        GenerateTermRanks()
        ' Joins each rank row to its subject detail, sorted by student, so course rank and subject
        ' rank sit side by side.
        Return getDataTable("SELECT R.AdmissionNo, R.CourseRank, D.CourseRank AS SubjectRank FROM USATermRankList AS R INNER JOIN USATermRankListDet AS D ON R.RankListId = D.RankListId ORDER BY R.AdmissionNo", conSchool)
    End Function

    <Fact>
    Public Sub RankGeneration_SubjectRankStartsAtOneBelowAFailedTopper()
        Start()
        ' Anu has the top term mark but the failing grade B in the subject; Biju passes it.
        Dim dt = RankTerm({8001, 45, 8012}, {8002, 40, 8011})
        ' Convert.ToString turns a null rank into "", so Anu shows "8001:" with no subject rank,
        ' and Biju, the only pass, is 1.
        Assert.Equal({"8001:", "8002:1"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("AdmissionNo") & ":" & Convert.ToString(r("SubjectRank"))))
    End Sub

    <Fact>
    Public Sub RankGeneration_EveryGradeBelowTheMinimumFails()
        Start()
        ' Two grades below the school minimum (33): B 30-49 and C 0-29. Anu's 20 of 50 is a B.
        Exec(conSchool, "UPDATE USAGradeMaster SET MinPercentage=? WHERE GradeId=?", 30, 8012)
        ' Grade C is added for 0-29, and B has been moved to 30-49.
        Exec(conSchool, "INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 8013, 3, "C", 801, 0, 0, 29)
        Dim dt = RankTerm({8001, 20, 8012}, {8002, 40, 8011})
        ' Anu gets neither a course nor a subject rank; Biju is 1 in both.
        Assert.Equal({"8001::", "8002:1:1"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("AdmissionNo") & ":" & Convert.ToString(r("CourseRank")) & ":" & Convert.ToString(r("SubjectRank"))))
    End Sub

    <Fact>
    Public Sub GenerateStudentDetails_WritesTheClassNineSheet()
        Start()
        ' The class nine constant makes the run write the class nine sheet.
        Exec(conSchool, "UPDATE Courses SET ConfirmCourse=? WHERE CourseID=?", gcnstCourseNine, CourseId)
        Exec(conSchool, "UPDATE USASubjectMaster SET SubjectCode=? WHERE SubjectId=?", "184", 801)
        Exec(conSchool, "UPDATE Students SET Gender=?", "F")
        ' Only Anu has a register row, giving the mother's name and birth date. Biju has none and
        ' still gets a row in the sheet.
        Exec(conReg, "INSERT INTO StudentRegister (AdmissionNo, MotherName, FatherName, DOB, AdmissionDate) VALUES (?,?,?,?,?)", 8001, "Mini", "Mohan", New Date(2005, 3, 4), New Date(2010, 6, 1))
        ' Started with 0 so the timer cancels the save dialog, and the sheet is then read from
        ' Temp.xlsx.
        AnswerPickerWith(0)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmGenerateStudentDetailsls)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.CboDivision, DivisionId)
        frm.btnGenerate.PerformClick()
        frm.Close()
        Assert.Empty(Messages)
        Dim ws = ReadSheet("Temp.xlsx")
        Assert.Equal("CLASSIX", ws.Name)
        Assert.Equal("CNAME", CStr(ws.Range("E1").Value))
        Assert.Equal("Anu", CStr(ws.Range("E2").Value))
        Assert.Equal("Mini", CStr(ws.Range("F2").Value))
        ' The birth date is written as day, month and four-digit year with no separators.
        Assert.Equal("04032005", CStr(ws.Range("X2").Value))
        ' Subject code 184 goes in column K.
        Assert.Equal("184", CStr(ws.Range("K2").Value))
        Assert.Equal("Biju", CStr(ws.Range("E3").Value))
    End Sub

    <Fact>
    Public Sub GenerateStudentDetails_AllDivisionsWritesTheSubjectCodes()
        Start()
        Exec(conSchool, "UPDATE Courses SET ConfirmCourse=? WHERE CourseID=?", gcnstCourseNine, CourseId)
        Exec(conSchool, "UPDATE USASubjectMaster SET SubjectCode=? WHERE SubjectId=?", "184", 801)
        Exec(conSchool, "UPDATE Students SET Gender=?", "F")
        AnswerPickerWith(0)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmGenerateStudentDetailsls)
        Pick(frm, frm.cboCourse, CourseId)
        ' -9999 is picked for the division, the value the test name ties to all divisions.
        Pick(frm, frm.CboDivision, -9999)
        frm.btnGenerate.PerformClick()
        frm.Close()
        ' On failure, the joined messages become the assertion text.
        Assert.True(Messages.Count = 0, String.Join(" | ", Messages))
        Dim ws = ReadSheet("Temp.xlsx")
        ' Rows 2 and 3 hold Anu and Biju, each with code 184.
        Assert.Equal({"Anu:184", "Biju:184"}, {"2", "3"}.Select(Function(r) Convert.ToString(ws.Range("E" & r).Value) & ":" & Convert.ToString(ws.Range("K" & r).Value)))
    End Sub

    <Fact>
    Public Sub CbseUploadSheet_WritesEachStudentsInternalMarkUnderTheSubjectCode()
        Start()
        ' The class ten constant selects the upload sheet.
        Exec(conSchool, "UPDATE Courses SET ConfirmCourse=? WHERE CourseID=?", gcnstCourseTen, CourseId)
        Exec(conSchool, "UPDATE USASubjectMaster SET SubjectCode=? WHERE SubjectId=?", "184", 801)
        Exec(conSchool, "UPDATE Students SET CBSERegNo=? WHERE AdmissionNo=?", "R1", 8001)
        Exec(conSchool, "UPDATE Students SET CBSERegNo=? WHERE AdmissionNo=?", "R2", 8002)
        ' Final setting 1 and its detail tie trial 801 to the assessment's term.
        Exec(conSchool, "INSERT INTO USACourseFinalSetting (FinalSettingId, CourseSubjectAssessmentId, TermId) VALUES (?,?,?)", 1, 801, TermId)
        Exec(conSchool, "INSERT INTO USACourseFinalSettingDet (FinalSettingDetId, FinalSettingId, TrialId) VALUES (?,?,?)", 1, 1, TrialId)
        Exec(conSchool, "INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", 1, CourseSubjectId, 8001)
        ' Anu's internal mark is 17.5, with an assessment maximum of 20. Biju has no final rows.
        Exec(conSchool, "INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, InternalMark) VALUES (?,?,?,?)", 1, 1, TermId, 17.5)
        Exec(conSchool, "INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, MaxMark) VALUES (?,?,?,?)", 1, 1, 801, 20)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmCbse_RALLERELExcelSheetForUploading)
        ' Course and term are already selected when the form opens.
        Assert.Equal(CourseId, CInt(frm.cboCourse.SelectedValue))
        Assert.Equal(TermId, CInt(frm.cboTerm.SelectedValue))
        ' Output folder, so ReadSheet finds the file in RunFolder.
        frm.txtBrowse.Text = RunFolder
        ' The Generate button asks frmSystemAdminLogin, the vendor's gate, first: the generation is reached directly.
        frm.GetType().GetMethod("GenerateConvertedMarks", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, Nothing)
        frm.Close()
        Assert.Equal({"Generated Successfully"}, Messages.ToArray())
        ' The file name is matched with wildcards, and Single requires exactly one match.
        Dim ws = ReadSheet("L*_X_1920_IA*")
        Assert.Equal("X_1920_IA", ws.Name)
        Assert.Equal({"CANDID", "CNAME", "SUB1", "SUB1_IA"}, {"B1", "C1", "D1", "E1"}.Select(Function(c) CStr(ws.Range(c).Value)))
        Assert.Equal({"R1", "Anu", "184", "17.5"}, {"B2", "C2", "D2", "E2"}.Select(Function(c) CStr(ws.Range(c).Value)))
        ' Biju, with no internal mark, is written as 0.0.
        Assert.Equal({"R2", "Biju", "184", "0.0"}, {"B3", "C3", "D3", "E3"}.Select(Function(c) CStr(ws.Range(c).Value)))
    End Sub

    <Fact>
    Public Sub PromotionList_ShowsWhoPassedOnTheTermGrade()
        Start()
        ' Anu has grade B (8012) and Biju A (8011). Each term row has one assessment out of 25.
        For Each s In {New Object() {1, 8001, 8012}, New Object() {2, 8002, 8011}}
            Exec(conSchool, "INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", s(0), CourseSubjectId, s(1))
            Exec(conSchool, "INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, TermGradeId) VALUES (?,?,?,?)", s(0), s(0), TermId, s(2))
            Exec(conSchool, "INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, MaxMark) VALUES (?,?,?,?)", s(0), s(0), 801, 25)
        Next
        Exec(conSchool, "UPDATE Courses SET ConfirmCourse=? WHERE CourseID=?", "6", CourseId)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmPromotionList)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboTerm, TermId)
        frm.btnView.PerformClick()
        Assert.Empty(Messages)
        ' The report's first data source is read before Close.
        Dim dt = CType(frm.rvPromotionList.LocalReport.DataSources(0).Value, DataTable)
        frm.Close()
        ' Sorted by the joined text so row order doesn't matter: B gives Needs Improvement, A
        ' gives Passed.
        Assert.Equal({"Anu:Needs Improvement", "Biju:Passed"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("Name") & ":" & r("Status")).OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub PromotionList_OverAllListsStudentsWithEmptyMarks()
        Start()
        ' Only Anu has final rows.
        Exec(conSchool, "INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", 1, CourseSubjectId, 8001)
        Exec(conSchool, "INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, TermGradeId) VALUES (?,?,?,?)", 1, 1, TermId, 8012)
        Exec(conSchool, "INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, MaxMark) VALUES (?,?,?,?)", 1, 1, 801, 25)
        Exec(conSchool, "UPDATE Courses SET ConfirmCourse=? WHERE CourseID=?", "6", CourseId)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmPromotionList)
        Pick(frm, frm.cboCourse, CourseId)
        Pick(frm, frm.cboTerm, TermId)
        ' Switches to over-all mode before viewing.
        frm.rbnOveralli.Checked = True
        frm.btnView.PerformClick()
        Assert.Empty(Messages)
        Dim dt = CType(frm.rvPromotionList.LocalReport.DataSources(0).Value, DataTable)
        frm.Close()
        ' Biju has no final rows yet is listed, with an empty status.
        Assert.Equal({"Anu:Needs Improvement", "Biju:"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("Name") & ":" & r("Status")).OrderBy(Function(x) x))
    End Sub
End Class
