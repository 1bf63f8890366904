Imports System.Windows.Forms
Imports RALLEREL
Imports System.Reflection
Imports Xunit

''' <summary>
''' Mark entry jobs (frmTrialMarkEntry), driven the way mnuTrialMarkEntry opens the screen. Each test
''' starts behind the licence check through the shared helper TestData.StartPatched (fresh data,
''' conReg/conSchool open, administrator logged in) and inserts its own course settings: one course
''' and division with two students, a Part-1 subject with one assessment of maximum mark 25.
''' </summary>
Public Class TrialMarkEntryTests
    ''' <summary>
    ''' Every row the tests insert uses the id 901. The Part-2 helper adds rows with 902 beside
    ''' them, so queries and asserts can name all rows directly.
    ''' </summary>
    Const CourseId As Integer = 901, DivisionId As Integer = 901, CoursePartId As Integer = 901
    Const CourseSubjectId As Integer = 901, CourseSubjectAssessmentId As Integer = 901
    Const TermId As Integer = 901, TrialId As Integer = 901, CourseSubjectTrialId As Integer = 901

    ''' <summary>
    ''' Inserts a full chain from course down to trial, so that each combo on the screen has a row
    ''' to pick. The values passed to Exec are positional and must follow each INSERT's column list.
    ''' Anu (9001, class number 1) comes before Biju (9002, class number 2).
    ''' </summary>
    Friend Shared Sub AddCourseSettings()
        Exec("INSERT INTO Courses (CourseID, Description, CourseOrder) VALUES (?,?,?)", CourseId, "Test Course", 1)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (?,?,?,?)", DivisionId, CourseId, "A", 1)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 9001, "9001", "Anu", 1, CourseId, DivisionId, False)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus) VALUES (?,?,?,?,?,?,?)", 9002, "9002", "Biju", 2, CourseId, DivisionId, False)
        ' The Part-1 master row is added only when isExistingRecord finds no row with that PartId.
        ' An unconditional insert would repeat the key whenever the fresh data already holds it.
        If Not isExistingRecord("USAPartMaster", "PartId=" & gcnstPart1Id) Then
            Exec("INSERT INTO USAPartMaster (PartId, PartName, Description, PartOrder) VALUES (?,?,?,?)", CInt(gcnstPart1Id), "Part-1", "Scholastic", 1)
        End If
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 901, "Test Scale")
        ' Scale 901 splits on percentage: 50 to 100 gives grade A (point 2), and 0 to 49 gives
        ' grade B (point 1).
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9011, 1, "A", 901, 2, 50, 100)
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9012, 2, "B", 901, 1, 0, 49)
        ' EntryMethod "M" is the setting under which these tests type marks. AddPart2Subject
        ' passes "G" for the grade-save test.
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", CoursePartId, CourseId, CInt(gcnstPart1Id), 901, "M")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 901, "Test Subject", "TST", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", CourseSubjectId, CoursePartId, 901, 1, "Y")
        Exec("INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (?,?,?,?)", 901, "Test Assessment", "TA", "I")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", CourseSubjectAssessmentId, CourseSubjectId, 901, 100, 1, "Y")
        Exec("INSERT INTO USATermMaster (TermId, TermName, TermOrder) VALUES (?,?,?)", TermId, "Test Term", 1)
        Exec("INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (?,?,?)", TrialId, "Unit Test 1", 901)
        ' MaxMark 25 is the value shown in txtMaxMark, the base for the percentage column, and the
        ' limit that the over-maximum test crosses with 30.
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, 1, 25)
    End Sub

    ''' <summary>
    ''' Makes the combo the active control before setting SelectedValue, so the change arrives with
    ''' that combo active, as it would after a user's pick.
    ''' </summary>
    Friend Shared Sub Choose(frm As Form, cbo As ComboBox, value As Object)
        frm.ActiveControl = cbo
        cbo.SelectedValue = value
    End Sub

    ''' <summary>Opens the screen as its menu handler does and picks the test course's assessment.</summary>
    Private Shared Function OpenAndView(Optional part As Integer = CoursePartId, Optional subject As Integer = CourseSubjectId, Optional assessment As Integer = CourseSubjectAssessmentId) As frmTrialMarkEntry
        ' Show raises the form's Load before any choice is made.
        Dim frm As New frmTrialMarkEntry
        frm.Show()
        ' Choices are made in the screen's order, course first and trial last, so each list is set
        ' after the ones above it.
        Choose(frm, frm.cboCourse, CourseId)
        Choose(frm, frm.cboDivision, DivisionId)
        Choose(frm, frm.cboPart, part)
        Choose(frm, frm.cboSubject, subject)
        Choose(frm, frm.cboAssessment, assessment)
        Choose(frm, frm.cboTerm, TermId)
        Choose(frm, frm.cboTrial, TrialId)
        ' PerformClick raises btnView's Click as a user's click would; the grid is filled for the
        ' chosen trial here.
        frm.btnView.PerformClick()
        Return frm
    End Function

    ''' <summary>Types into the grid's editing box of a cell, as the user does.</summary>
    Private Shared Function EditCell(frm As frmTrialMarkEntry, row As Integer, col As Integer) As TextBox
        With frm.dgvTrialMarkEntry
            ' Makes the cell current and starts editing with its text selected. The cast to
            ' TextBox needs the column to use a text box editor. The caller's EndEdit commits what
            ' is written.
            .CurrentCell = .Rows(row).Cells(col)
            .BeginEdit(True)
            Return CType(.EditingControl, TextBox)
        End With
    End Function

    Private Shared Function SavedMarks() As DataTable
        ' Joins each detail row to its entry header for the test trial. Ordering by AdmissionNo
        ' puts Anu (9001) in row 0 and Biju (9002) in row 1.
        Return getDataTable("SELECT USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.Attendance FROM USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId WHERE USATrialMarkEntry.CourseSubjectTrialId=" & CourseSubjectTrialId & " ORDER BY USATrialMarkEntryDet.AdmissionNo", conSchool)
    End Function

    <Fact>
    Public Sub TrialMarksAreSavedAndFoundOnReopen()
        StartPatched()
        AddCourseSettings()
        Dim frm = OpenAndView()
        Assert.Equal("25", frm.txtMaxMark.Text)
        ' Column 5 is the mark column. Biju's 20.5 below checks that a decimal mark survives the
        ' save.
        EditCell(frm, 0, 5).Text = "18"
        frm.dgvTrialMarkEntry.EndEdit()
        EditCell(frm, 1, 5).Text = "20.5"
        frm.dgvTrialMarkEntry.EndEdit()
        frm.btnSave.PerformClick()
        frm.Close()

        ' Both students had marks, so two detail rows are expected.
        Dim marks = SavedMarks()
        Assert.Equal(2, marks.Rows.Count)
        Assert.Equal(18D, CDec(marks.Rows(0)("Mark")))
        Assert.Equal(20.5D, CDec(marks.Rows(1)("Mark")))

        frm = OpenAndView()
        Assert.Equal(18D, CDec(frm.dgvTrialMarkEntry.Rows(0).Cells(5).Value))
        ' Column 6 holds the percentage: Anu's 18 out of a maximum of 25 is 18 / 25 × 100 = 72.
        Assert.Equal(72D, CDec(frm.dgvTrialMarkEntry.Rows(0).Cells(6).Value))
        frm.Close()
    End Sub

    <Fact>
    Public Sub AbsentStudentIsSavedWithoutMark()
        StartPatched()
        AddCourseSettings()
        Dim frm = OpenAndView()
        EditCell(frm, 0, 5).Text = "10"
        frm.dgvTrialMarkEntry.EndEdit()
        Dim attendance = EditCell(frm, 1, 4)
        ' OnKeyDown is protected, so it is reached through reflection. It presses A in Biju's
        ' attendance editor (column 4), which the asserts below expect to be saved as absent with
        ' a null mark.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(attendance, {New KeyEventArgs(Keys.A)})
        frm.dgvTrialMarkEntry.EndEdit()
        frm.btnSave.PerformClick()
        frm.Close()

        Dim marks = SavedMarks()
        Assert.Equal("A", CStr(marks.Rows(1)("Attendance")))
        Assert.True(IsDBNull(marks.Rows(1)("Mark")))
    End Sub

    <Fact>
    Public Sub MarkAboveMaximumIsRefused()
        StartPatched()
        AddCourseSettings()
        Dim frm = OpenAndView()
        EditCell(frm, 0, 5).Text = "30"
        ' DoEvents lets pending window messages run before EndEdit. After that, a "Check Mark"
        ' message is expected and the refused 30 must leave the cell empty.
        Application.DoEvents()
        frm.dgvTrialMarkEntry.EndEdit()
        Assert.Contains(messages, Function(m) m.Contains("Check Mark"))
        Assert.True(String.IsNullOrEmpty(CStr(frm.dgvTrialMarkEntry.Rows(0).Cells(5).Value)))
        frm.Close()
    End Sub

    <Fact>
    Public Sub FinalisedMarksRefuseEntryToAUserWithoutFullPower()
        StartPatched()
        AddCourseSettings()
        ' A teacher (not power 1) allotted the subject, whose marks for the trial are finalised.
        gLoginUserPowerId = 2
        ' Allots the test subject and division to the logged-in user. The next row marks that
        ' trial's marks as finalised with "Y".
        Exec("INSERT INTO USAUserPower (PowerId, UserId, CourseSubjectId, DivisionId) VALUES (?,?,?,?)", 901, gLoginUserId, CourseSubjectId, DivisionId)
        Exec("INSERT INTO USAUserPowerFinal (FinalId, CourseSubjectId, DivisionId, CourseSubjectTrialId, Finalised) VALUES (?,?,?,?,?)", 901, CourseSubjectId, DivisionId, CourseSubjectTrialId, "Y")
        Dim frm = OpenAndView()
        Assert.Contains(Messages, Function(m) m.Contains("User has no power to view this data"))
        ' Counts grid rows whose column 2 (admission number) holds a value. Zero means no student
        ' was listed for the refused user.
        Assert.Equal(0, frm.dgvTrialMarkEntry.Rows.Cast(Of DataGridViewRow).Count(Function(r) r.Cells(2).Value IsNot Nothing))
        frm.Close()

        ' Once the marks are no longer finalised the same teacher sees the students.
        Messages.Clear()
        ' Only the Finalised flag changes, so the same user and allotment now see the list.
        Exec("UPDATE USAUserPowerFinal SET Finalised='N' WHERE FinalId=901")
        frm = OpenAndView()
        Assert.DoesNotContain(Messages, Function(m) m.Contains("no power"))
        ' Column 2 of row 0 holds Anu's admission number.
        Assert.Equal(9001, CInt(frm.dgvTrialMarkEntry.Rows(0).Cells(2).Value))
        frm.Close()
    End Sub

    ''' <summary>
    ''' Subject Art (902) of Part 2 (course part 902, the same grade scale) with the given entry
    ''' method, assessment 902 and trial 901 in term 901.
    ''' </summary>
    Private Shared Sub AddPart2Subject(entryMethod As String)
        ' The Part-2 course part reuses grade scale 901 and course 901 and takes its entry method
        ' from the caller.
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", 902, CourseId, CInt(gcnstPart2Id), 901, entryMethod)
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 902, "Art", "ART", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 902, 902, 902, 1, "Y")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 902, 902, 901, 100, 1, "Y")
        ' The Part-2 trial reuses term 901 and trial 901 under course subject assessment 902, with
        ' a maximum mark of 2.
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", 902, 902, TermId, TrialId, 1, 2)
    End Sub

    <Fact>
    Public Sub Part2MarkExportListsStudentsWithoutMarks()
        StartPatched()
        AddCourseSettings()
        AddPart2Subject("M")
        ' Opens the screen on course part 902, course subject 902 and course subject assessment
        ' 902 instead of the Part-1 defaults.
        Dim frm = OpenAndView(902, 902, 902)
        ' Delete on Anu's mark cell, which holds no mark yet.
        frm.dgvTrialMarkEntry.CurrentCell = frm.dgvTrialMarkEntry.Rows(0).Cells(5)
        ' Delete is pressed on the grid itself, not on an editing box, while the current cell is
        ' empty. The last assert checks that no "Object reference" message comes from this.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.dgvTrialMarkEntry, {New KeyEventArgs(Keys.Delete)})
        ' The export is read back through the helper of ToolCriteriaSubSubjectAndAttendanceTests.
        ' Cell B6 is expected to name Biju even though no marks were entered.
        Dim sheet = ToolCriteriaSubSubjectAndAttendanceTests.ExportedSheet(frm, frm.btnExport, 2)
        Assert.Equal("Biju", CStr(sheet.Range("B6").Value))
        Assert.DoesNotContain(Messages, Function(m) m.Contains("Object reference"))
    End Sub

    <Fact>
    Public Sub Part2GradeSaveWithNoGradeChosenSaysNoDataToSave()
        StartPatched()
        AddCourseSettings()
        AddPart2Subject("G")
        Dim frm = OpenAndView(902, 902, 902)
        ' Save runs with no grade chosen for either student.
        frm.btnSave.PerformClick()
        frm.Close()
        Assert.Contains(Messages, Function(m) m.Contains("No data to save"))
        ' Exec returns the count here. Zero entry headers shows that the refused save wrote
        ' nothing.
        Assert.Equal(0, CInt(Exec("SELECT COUNT(*) FROM USATrialMarkEntry")))
    End Sub
End Class
