Imports RALLEREL
Imports Xunit

''' <summary>
''' Masters (issue 11): one short test a job, through the form's own buttons, behind the licence
''' check. Assumes the shared helper TestData.StartBehindLicenceCheck (fresh data with the USA*
''' tables and predefined rows frmPatch makes, globals set as frmLogin sets them) and
''' TestData.Messages (texts of the message boxes it closed).
''' </summary>
Public Class MastersTests

    Friend Shared Function Count(ByVal sql As String) As Integer
        Return CInt(Exec(sql))
    End Function

    ''' <summary>Opens a form the way its MainMenu handler does.</summary>
    Friend Shared Function Open(Of T As Form)(ByVal f As T) As T
        If Not Global.RALLEREL.My.MyProject.Forms.MainMenu.Visible Then Global.RALLEREL.My.MyProject.Forms.MainMenu.Show()
        f.MdiParent = Global.RALLEREL.My.MyProject.Forms.MainMenu
        f.Show()
        f.BringToFront()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Selects the first real item (set items such as --SELECT-- carry negative ids).</summary>
    Friend Shared Sub PickFirst(ByVal cbo As ComboBox)
        cbo.Select()
        For i As Integer = 0 To cbo.Items.Count - 1
            If TypeOf cbo.Items(i) Is DataRowView AndAlso CLng(CType(cbo.Items(i), DataRowView)(0)) >= 0 Then
                cbo.SelectedIndex = i
                Exit Sub
            End If
        Next
    End Sub

    Private Shared Function Saw(ByVal text As String) As Boolean
        Return TestData.Messages.Any(Function(m) m IsNot Nothing AndAlso m.Contains(text))
    End Function

    <Fact>
    Public Sub AssessmentType_AddsAndRefusesDuplicate()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmAssessment)
        f.txtAssName.Text = "Oral Test" : f.txtAssShort.Text = "OT" : f.rdbAssInternal.Checked = True
        f.btnSave.PerformClick()
        f.txtAssName.Text = "Oral Test" : f.txtAssShort.Text = "OT2"
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAAssessmentMaster WHERE AssessmentName='Oral Test' AND AssessmentType='I'"))
        Assert.True(Saw("already exists"))
    End Sub

    <Fact>
    Public Sub AssessmentTool_AddsAndRefusesEmptyName()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmAssessmentTool)
        f.txtToolName.Text = "  "
        f.btnSave.PerformClick()
        f.txtToolName.Text = "Quiz"
        f.btnSave.PerformClick()
        f.Close()
        Assert.True(Saw("Enter Assessment Tool"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAToolMaster WHERE ToolName='Quiz'"))
    End Sub

    <Fact>
    Public Sub AssessmentCriteria_Adds()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmAssessmentCriteria)
        f.txtAssementCriteria.Text = "Neatness"
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USACriteriaMaster WHERE CriteriaName='Neatness'"))
    End Sub

    <Fact>
    Public Sub Assessment_AddsUnderAType()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmAssessmentTrial)
        f.txtTrial.Text = "Unit Test X"
        PickFirst(f.cboAssessment)
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USATrialMaster WHERE TrialName='Unit Test X' AND AssessmentId>0"))
    End Sub

    <Fact>
    Public Sub Subject_AddsRefusesDuplicateAndNewModeDelete()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmSubject)
        f.txtSubjectName.Text = "Computer Science" : f.txtShortName.Text = "CS" : f.txtSubjectCode.Text = "083"
        f.btnSave.PerformClick()
        f.txtSubjectName.Text = "Computer Science" : f.txtShortName.Text = "CS"
        f.btnSave.PerformClick()
        f.btnDelete.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USASubjectMaster WHERE SubjectName='Computer Science' AND ShortName='CS' AND SubjectCode='083' AND SubjectStatus='N' AND SubjectId>100"))
        Assert.True(Saw("Subject already exists"))
        Assert.True(Saw("Deletion is not possible in 'New' Mode"))
    End Sub

    <Fact>
    Public Sub Grade_AddsToAScale()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmGrade)
        PickFirst(f.cboType)
        f.txtGrade.Text = "Z9" : f.txtOrder.Text = "99" : f.txtPoint.Text = "1"
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAGradeMaster WHERE GradeName='Z9' AND GradeSlNo=99"))
    End Sub

    <Fact>
    Public Sub GradingScale_AddsAndRefusesDuplicate()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmGradingScale)
        f.txtGradeType.Text = "Ten Point"
        f.btnSave.PerformClick()
        f.txtGradeType.Text = "Ten Point"
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAGradeTypeMaster WHERE GradeTypeName='Ten Point'"))
        Assert.True(Saw("Grading Scale already exists"))
    End Sub

    <Fact>
    Public Sub Remarks_AddsToACategory()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmRemarks)
        PickFirst(f.cboCategory)
        f.txtRemarks.Text = "Keeps trying"
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USARemarks WHERE Remarks='Keeps trying'"))
    End Sub

    <Fact>
    Public Sub PeriodicAssessmentGroup_AddsPromotionBased()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmPeriodicAssessment)
        f.txtPeriodicAssessment.Text = "Monthly" : f.rbtCPYes.Checked = True
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAPeriodicAssessment WHERE PeriodicAssessment='Monthly' AND PromotionBased='Y'"))
    End Sub
End Class
