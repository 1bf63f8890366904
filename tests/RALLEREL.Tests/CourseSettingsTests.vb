Imports System.Data.OleDb
Imports RALLEREL
Imports Xunit

''' <summary>
''' Course settings (issue 12): tests through the form's own buttons, behind the licence check
''' (TestData.StartBehindLicenceCheck, TestData.Messages as in MastersTests). Each test adds its own
''' section and course with plain SQL on conSchool.
''' </summary>
Public Class CourseSettingsTests

    Private Shared Sub AddCourse()
        Call New OleDbCommand("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (1, 'Primary', 1)", conSchool).ExecuteNonQuery()
        Call New OleDbCommand("INSERT INTO Courses (CourseID, Description, ConfirmCourse, CourseOrder, SectionID) VALUES (1, 'I', 'I', 1, 1)", conSchool).ExecuteNonQuery()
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

    <Fact>
    Public Sub CoursePart_LinksCourseWithPartAndRefusesTheSameLinkTwice()
        TestData.StartBehindLicenceCheck()
        AddCourse()
        Dim f = MastersTests.Open(Global.RALLEREL.My.MyProject.Forms.frmCoursePart)
        For attempt As Integer = 1 To 2
            PickValue(f.cboSection, 1)
            PickValue(f.CboCourse, 1)
            PickValue(f.cboPart, gcnstPart2Id)
            MastersTests.PickFirst(f.cboGradingScale)
            f.rbMark.Checked = True
            f.btnSave.PerformClick()
        Next
        f.Close()
        Assert.Equal(1, MastersTests.Count("SELECT COUNT(*) FROM USACoursePart WHERE CourseId=1 AND PartId=" & gcnstPart2Id & " AND EntryMethod='M'"))
        Assert.Contains(TestData.Messages, Function(m) m IsNot Nothing AndAlso m.Contains("Course Part already exists"))
    End Sub
End Class
