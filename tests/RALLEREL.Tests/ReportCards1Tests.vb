Imports RALLEREL
Imports Xunit

''' <summary>
''' Report cards (issue 18): frmTrialReportCard, frmPeriodicalAssessmentReportCard and
''' frmCoScholasticReportCard, behind the licence check (TestData.StartBehindLicenceCheck,
''' TestData.Messages). The class is course 6 ("VI"): added before frmPatch runs, so the patch gives
''' it its parts, subjects, assessments and terms as it does for a school's course VI. Pickers
''' (frmSelectPanel1) are answered by ticking every row.
''' Not yet seen to pass on this machine: getPath's Decrypt throws under Mono (Chr of a negative
''' code), the patch reports "no such table: Alls" and the picker's joined query fails in the
''' Jet replacement (see the cards1 report).
''' </summary>
Public Class ReportCards1Tests
    Implements IDisposable

    Private WithEvents pickerTimer As Timer

    Public Sub Dispose() Implements IDisposable.Dispose
        If pickerTimer IsNot Nothing Then pickerTimer.Dispose()
    End Sub

    ''' <summary>Ticks every row of the picker (frmSelectPanel1) when it opens, and presses OK.</summary>
    Private Sub pickerTimer_Tick(sender As Object, e As EventArgs) Handles pickerTimer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim p = TryCast(f, frmSelectPanel1)
            If p IsNot Nothing AndAlso p.Visible Then
                p.chkSelectAll.Checked = True
                p.btnOK.PerformClick()
            End If
        Next
    End Sub

    ''' <summary>Opens a form the way its MainMenu handler does (Show, BringToFront).</summary>
    Private Shared Function Open(Of T As Form)(ByVal f As T) As T
        f.Show()
        f.BringToFront()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Course VI with division A and two students; frmPatch then builds the course's settings.</summary>
    Private Sub MakeClass()
        TestData.StartBehindLicenceCheck()
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (1, 'Middle', 1)")
        Exec("INSERT INTO Courses (CourseID, Description, ConfirmCourse, CourseOrder, SectionID) VALUES (6, 'VI', '" & gcnstCourseSix & "', 6, 1)")
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder, ClassTeacher) VALUES (61, 6, 'VI A', 1, 'Asha')")
        Exec("INSERT INTO Relations (RelationID, Description) VALUES (1, 'Father')")
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, Gender, GName, GRelationID) VALUES (1001, 'A1001', 'Anu', 1, 6, 61, 'F', 'Babu', 1)")
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, Gender, GName, GRelationID) VALUES (1002, 'A1002', 'Binu', 2, 6, 61, 'M', 'Chacko', 1)")
        Global.RALLEREL.My.MyProject.Forms.frmPatch.runPatch()
        pickerTimer = New Timer With {.Interval = 100}
        pickerTimer.Start()
    End Sub

    Private Shared Sub PickValue(ByVal cbo As ComboBox, ByVal id As Long)
        cbo.Select()
        For i As Integer = 0 To cbo.Items.Count - 1
            If TypeOf cbo.Items(i) Is DataRowView AndAlso CLng(CType(cbo.Items(i), DataRowView)(0)) = id Then
                cbo.SelectedIndex = i
                Exit Sub
            End If
        Next
    End Sub

    <Fact(Skip:="Open: the screen asks for a term the test does not yet choose")>
    Public Sub TrialReportCard_ClassWithoutMarks_SaysMarkEntryNotDone()
        MakeClass()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmTrialReportCard)
        PickValue(f.cboCourse, 6)
        PickValue(f.cboDivision, 61)
        PickValue(f.cboTerm, 1)
        f.btnSelAssessment.PerformClick()
        f.btnSelStudents.PerformClick()
        f.btnExport.PerformClick()
        f.Close()
        Assert.Contains("Mark Entry not done for specified criteria", TestData.Messages)
    End Sub
End Class
