Imports RALLEREL
Imports Xunit

''' <summary>
''' Report cards: frmTrialReportCard of a class with no marks entered, behind the licence
''' check. The class (CourseSixClass.MakeClass) is course 6 ("VI"), added before frmPatch runs, so the
''' patch gives it its parts, subjects and assessments as it does for a school's course VI; the test
''' adds the Term-1 trial the term list is filled from. Pickers (frmSelectPanel1) are answered by
''' ticking every row.
''' </summary>
Public Class TrialReportCardWithoutMarksTests
    Implements IDisposable

    Private dialogs As CardDialogs

    Public Sub Dispose() Implements IDisposable.Dispose
        If dialogs IsNot Nothing Then dialogs.Dispose()
    End Sub

    <Fact>
    Public Sub TrialReportCard_ClassWithoutMarks_SaysMarkEntryNotDone()
        dialogs = MakeClass()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmTrialReportCard)
        PickValue(f.cboCourse, 6)
        PickValue(f.cboDivision, 61)
        PickValue(f.cboTerm, 1)
        f.btnSelAssessment.PerformClick()
        f.btnSelStudents.PerformClick()
        f.btnExport.PerformClick()
        f.Close()
        Assert.Equal({"Mark Entry not done for specified criteria"}, Messages.ToArray())
    End Sub

    <Fact>
    Public Sub TrialReportCard_PhotoWidthNeverSaved_ShowsTheDefaultWidth()
        dialogs = MakeClass()
        Dim cmd = conReg.CreateCommand()
        cmd.CommandText = "DELETE FROM SystemSettings WHERE FormName = 'frmTrialReportCard' AND Settings = 'STUD_PHOTO_WIDTH'"
        cmd.ExecuteNonQuery()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmTrialReportCard)
        f.rdbStudentPhotoHeight.Checked = True
        f.rdbStudentPhotoWidth.Checked = True
        Dim shown As String = f.txtPhotoHeightWidth.Text
        f.Close()
        Assert.Equal("2.5", shown)
    End Sub
End Class
