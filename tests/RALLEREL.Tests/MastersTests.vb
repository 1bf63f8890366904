Imports RALLEREL
Imports Xunit

''' <summary>
''' Masters: one short test a job, through the form's own buttons, behind the licence
''' check. Assumes the shared helper TestData.StartBehindLicenceCheck (fresh data with the USA*
''' tables and predefined rows frmPatch makes, globals set as frmLogin sets them) and
''' TestData.Messages (texts of the message boxes it closed).
''' </summary>
Public Class MastersTests
    Implements IDisposable

    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread from the message loop. That loop keeps
    ''' running while a button's click waits on a picker, so the picker can be answered from here.
    ''' </summary>
    Private WithEvents pickerTimer As Timer
    ''' <summary>
    ''' The text of the picker cell to double-click, read on every tick.
    ''' </summary>
    Private pickText As String

    ''' <summary>
    ''' xUnit disposes the class after each test, and stopping the timer here keeps it from
    ''' answering pickers of later tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If pickerTimer IsNot Nothing Then pickerTimer.Dispose()
    End Sub

    ''' <summary>Answers the next frmSelect with a double-click on the row showing text.</summary>
    Friend Sub AnswerPicker(ByVal text As String)
        ' The timer is made once and only started here. No tick stops it, so every later visible
        ' frmSelect in the same test is answered with the same text until the next call changes
        ' it.
        pickText = text
        If pickerTimer Is Nothing Then pickerTimer = New Timer With {.Interval = 100}
        pickerTimer.Start()
    End Sub

    Private Sub pickerTimer_Tick(sender As Object, e As EventArgs) Handles pickerTimer.Tick
        ' Only a visible picker is answered, and until one shows, each tick does nothing.
        Dim p = Application.OpenForms.OfType(Of frmSelect)().FirstOrDefault(Function(f) f.Visible)
        If p Is Nothing Then Exit Sub
        For Each row As DataGridViewRow In p.dgdSelect.Rows
            For Each cell As DataGridViewCell In row.Cells
                ' Empty cells compare as "" and any column may match; the first matching cell in
                ' row order wins.
                If If(cell.Value, "").ToString() = pickText Then
                    ' OnCellDoubleClick is protected, so reflection invokes it to raise
                    ' CellDoubleClick for that cell, as a user's double-click would.
                    GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                        Invoke(p.dgdSelect, {New DataGridViewCellEventArgs(cell.ColumnIndex, row.Index)})
                    Exit Sub
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Converts whatever Exec returns for the query, which here is the single value of a COUNT(*).
    ''' </summary>
    Friend Shared Function Count(ByVal sql As String) As Integer
        Return CInt(Exec(sql))
    End Function

    ''' <summary>Selects the first real item (set items such as --SELECT-- carry negative ids).</summary>
    Friend Shared Sub PickFirst(ByVal cbo As ComboBox)
        ' The box is given focus before its index changes, as happens when a user makes a choice.
        cbo.Select()
        For i As Integer = 0 To cbo.Items.Count - 1
            ' Items that are not a DataRowView are skipped, and the id comes from the view's first
            ' column. If no item qualifies, the box is left unchanged and no error is raised.
            If TypeOf cbo.Items(i) Is DataRowView AndAlso CLng(CType(cbo.Items(i), DataRowView)(0)) >= 0 Then
                cbo.SelectedIndex = i
                Exit Sub
            End If
        Next
    End Sub

    Private Shared Function Saw(ByVal text As String) As Boolean
        ' Matches a part of any captured message, skipping Nothing entries.
        Return TestData.Messages.Any(Function(m) m IsNot Nothing AndAlso m.Contains(text))
    End Function

    <Fact>
    Public Sub AssessmentType_AddsAndRefusesDuplicate()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmAssessment)
        ' The internal radio button is stored as AssessmentType 'I', which the count below checks.
        f.txtAssName.Text = "Oral Test" : f.txtAssShort.Text = "OT" : f.rdbAssInternal.Checked = True
        f.btnSave.PerformClick()
        ' The same name with a new short name must be refused, leaving one row.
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
        ' A name of spaces only counts as empty and is refused with a message; Quiz is then saved
        ' once.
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
        ' The AssessmentId>0 in the count below shows that a real type was saved, not a set item.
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
        ' A repeat of the name and short name is refused, and Delete is then pressed while the
        ' form is still in New mode.
        f.txtSubjectName.Text = "Computer Science" : f.txtShortName.Text = "CS"
        f.btnSave.PerformClick()
        f.btnDelete.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USASubjectMaster WHERE SubjectName='Computer Science' AND ShortName='CS' AND SubjectCode='083' AND SubjectStatus='N' AND SubjectId>100"))
        Assert.True(Saw("Subject already exists"))
        Assert.True(Saw("Deletion is not possible in 'New' Mode"))
    End Sub

    <Fact>
    Public Sub Subject_EditsAndDeletesASubjectFoundThroughThePicker()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmSubject)
        f.txtSubjectName.Text = "Robotics" : f.txtShortName.Text = "ROB"
        f.btnSave.PerformClick()
        f.txtSubjectName.Text = "Astronomy" : f.txtShortName.Text = "AST"
        f.btnSave.PerformClick()
        ' The picker opens inside btnEdit's click, so the answer is armed before the click.
        AnswerPicker("Astronomy")
        f.btnEdit.PerformClick()
        ' These values are captured here and asserted only after Close, so a failed assertion does
        ' not leave the form open.
        Dim caption = f.Text, shown = f.txtShortName.Text
        f.txtShortName.Text = "ASY"
        f.btnSave.PerformClick()
        ' Together with the count of one Astronomy row below, this shows the save in edit mode
        ' changed the row rather than adding one.
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USASubjectMaster WHERE SubjectName='Astronomy' AND ShortName='ASY'"))
        AnswerPicker("Robotics")
        f.btnEdit.PerformClick()
        f.btnDelete.PerformClick()
        f.Close()
        Assert.Equal("AST", shown)
        Assert.DoesNotContain("New", caption)
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USASubjectMaster WHERE SubjectName='Robotics'"))
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USASubjectMaster WHERE SubjectName='Astronomy'"))
        ' No message about an unsupported action appeared during the edit and the delete.
        Assert.False(Saw("not supported"))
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
    Public Sub GradingScale_AddsAfterADoubleClickOnABlankRow()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmGradingScale)
        ' The first grid row whose second cell is empty is the blank row, and its third cell is
        ' made current before the double-click.
        Dim blank = f.dgvGradeType.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(1).Value Is Nothing)
        f.dgvGradeType.CurrentCell = blank.Cells(2)
        ' After the double-click on a blank row, the form must still add a new scale.
        GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(f.dgvGradeType, {New DataGridViewCellEventArgs(2, blank.Index)})
        f.txtGradeType.Text = "Five Point"
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAGradeTypeMaster WHERE GradeTypeName='Five Point'"))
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
        ' The Yes button is stored as PromotionBased 'Y'.
        f.txtPeriodicAssessment.Text = "Monthly" : f.rbtCPYes.Checked = True
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAPeriodicAssessment WHERE PeriodicAssessment='Monthly' AND PromotionBased='Y'"))
    End Sub

    <Fact>
    Public Sub AssessmentTool_EditsAndDeletesARecordFoundThroughThePicker()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmAssessmentTool)
        f.txtToolName.Text = "Quiz"
        f.btnSave.PerformClick()
        AnswerPicker("Quiz")
        ' Editing the found tool renames it in place, so Group Quiz exists and Quiz no longer
        ' does.
        f.btnEdit.PerformClick()
        f.txtToolName.Text = "Group Quiz"
        f.btnSave.PerformClick()
        Assert.Equal(1, Count("SELECT COUNT(*) FROM USAToolMaster WHERE ToolName='Group Quiz'"))
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USAToolMaster WHERE ToolName='Quiz'"))
        AnswerPicker("Group Quiz")
        f.btnEdit.PerformClick()
        f.btnDelete.PerformClick()
        f.Close()
        Assert.Equal(0, Count("SELECT COUNT(*) FROM USAToolMaster WHERE ToolName='Group Quiz'"))
    End Sub

    <Fact>
    Public Sub SystemSettings_SavesTheSettings()
        TestData.StartPatched()
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmSystemSettings)
        ' Each tab is selected and DoEvents runs before that tab's fields are filled, so pending
        ' messages from the tab change are handled first. Each tab is saved by its own button.
        f.TabSettings.SelectedTab = f.USATab
        Application.DoEvents()
        f.txtAbsentLetter.Text = "AB" : f.txtminperInternal.Text = "40" : f.txtminperExternal.Text = "35"
        f.chkShowReamrksColum.Checked = False
        f.btnUSASave.PerformClick()
        f.TabSettings.SelectedTab = f.SchoolTab
        Application.DoEvents()
        f.txtAddress1.Text = "Main Road"
        f.btnSave.PerformClick()
        f.Close()
        Assert.Equal("40", getParams("USA_INTERNAL_PROMOTION_MINPER", conReg, Nothing))
        Assert.Equal("AB", getParams("USA_ABSENT_CHARACTER", conReg, Nothing))
        ' The unticked box is stored as the text "False", and all four settings are read back
        ' through conReg.
        Assert.Equal("False", getParams("SHOW_REMARKS", conReg, Nothing))
        Assert.Equal("Main Road", getParams("USA_ADDRESS1", conReg, Nothing))
    End Sub

    ''' <summary>Runs MainMenu's hideMenu (its Load runs it) for the logged-in power on a new MainMenu.</summary>
    Private Shared Function MenuAfterHideMenu() As MainMenu
        Dim m As New MainMenu
        ' hideMenu is private, so reflection invokes it on a form that is never shown. What it
        ' hides depends on gLoginUserPowerId at the time of the call.
        GetType(MainMenu).GetMethod("hideMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m, Nothing)
        Return m
    End Function

    Private Shared Function Node(ByVal tv As TreeView, ByVal caption As String) As TreeNode
        Dim all As New List(Of TreeNode)
        ' walk is declared before its lambda is assigned, so the lambda can call itself for each
        ' child collection. Nodes are gathered depth-first, parents before children.
        Dim walk As Action(Of TreeNodeCollection) = Nothing
        walk = Sub(nodes)
                   For Each n As TreeNode In nodes
                       all.Add(n) : walk(n.Nodes)
                   Next
               End Sub
        walk(tv.Nodes)
        ' First throws if no node has the caption, which fails the test at that point.
        Return all.First(Function(n) n.Text = caption)
    End Function

    Private Shared Sub PickLevel(ByVal f As frmUserPower, ByVal level As Integer)
        ' The group is chosen before the level, and DoEvents then lets messages from the level
        ' change be handled before the lists are used.
        PickFirst(f.cboUserGroup)
        f.cboLevel.Select()
        f.cboLevel.SelectedIndex = level
        Application.DoEvents()
    End Sub

    ''' <summary>Grants the group (Teacher, power 2) the Assessment Mark Entry menu through frmUserPower.</summary>
    Private Shared Function GrantMenu() As frmUserPower
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmUserPower)
        PickLevel(f, eUserLevel.uMenu)
        ' The grant is made by ticking the node in the avoid tree and then saving.
        Node(f.tvAvoidStructure, "Assessment Mark Entry").Checked = True
        f.btnSave.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub UserPower_GrantedMenuAndActionReachHideMenuAndIsActionAvailable()
        TestData.StartPatched()
        Dim f = GrantMenu()
        ' The page level adds the save action for the same page, and delete is not granted.
        PickLevel(f, eUserLevel.uPage)
        f.cboActions.SelectedValue = CInt(gEnumAction.SaveAction)
        f.chklistAvoided.SetItemChecked(f.chklistAvoided.FindStringExact("Assessment Mark Entry"), True)
        f.btnSave.PerformClick()
        f.Close()

        ' Power 2 is logged in only for the checks and is put back to 1 before any assertion, so a
        ' failure does not leave it set for later tests.
        gLoginUserPowerId = 2
        Dim m = MenuAfterHideMenu()
        ' Only the granted menu is shown: Tool Mark Entry stays hidden, save is available and
        ' delete is not.
        Dim shown = m.mnuTrialMarkEntry.Available, otherShown = m.mnuToolMarkEntry.Available
        Dim canSave = isActionAvailable("Assessment Mark Entry", gEnumAction.SaveAction)
        Dim canDelete = isActionAvailable("Assessment Mark Entry", gEnumAction.DeleteAction)
        m.Dispose()
        gLoginUserPowerId = 1
        Assert.True(shown) : Assert.False(otherShown) : Assert.True(canSave) : Assert.False(canDelete)
    End Sub

    <Fact>
    Public Sub UserPower_RevokedMenuIsHiddenByHideMenu()
        TestData.StartPatched()
        Dim f = GrantMenu()
        PickLevel(f, eUserLevel.uMenu)
        ' Ticking the node in the allow tree and pressing Delete revokes the menu.
        Node(f.tvAllowStructure, "Assessment Mark Entry").Checked = True
        f.btnDelete.PerformClick()
        f.Close()

        gLoginUserPowerId = 2
        Dim m = MenuAfterHideMenu()
        Dim shown = m.mnuTrialMarkEntry.Available
        m.Dispose()
        gLoginUserPowerId = 1
        Assert.False(shown)
        ' No UserOption rows remain for power 2 after the revoke.
        Assert.Equal(0, CInt(getDataTable("SELECT COUNT(*) FROM UserOption WHERE UserPowerID=2", conReg, Nothing).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Grade_SavesTwoGradesAndAsksForTheScaleAfterRefresh()
        TestData.StartPatched()
        ' Scale 801 is inserted directly so the test can choose it by id.
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (801, 'Test Scale')")
        Dim f = Open(Global.RALLEREL.My.MyProject.Forms.frmGrade)
        CourseSettingsTests.PickValue(f.cboType, 801)
        f.txtGrade.Text = "A1" : f.txtOrder.Text = "1" : f.txtPoint.Text = "2"
        f.btnSave.PerformClick()
        ' Save and Refresh leave the focus on the scale list and put it back on --SELECT--.
        f.btnRefresh.PerformClick()
        ' The scale list's value right after Refresh is kept for the check below.
        Dim afterRefresh = f.cboType.SelectedValue
        f.txtGrade.Text = "A2" : f.txtOrder.Text = "2" : f.txtPoint.Text = "1"
        ' This save, with no scale chosen, must be refused, and its messages are joined for the
        ' check.
        f.btnSave.PerformClick()
        Dim refusal = String.Join(" | ", TestData.Messages)
        ' Choosing the scale again lets the same grade be saved.
        CourseSettingsTests.PickValue(f.cboType, 801)
        f.btnSave.PerformClick()
        f.Close()
        ' The joined messages serve as the failure text, so a wrong value shows what the form
        ' said.
        Assert.True(afterRefresh IsNot Nothing AndAlso CInt(afterRefresh) = -99999, refusal)
        Assert.Equal("Select Grading Scale", refusal)
        ' Both grades end up under scale 801: A1 from the first save and A2 from the save after
        ' the scale was chosen again.
        Assert.Equal(2, Count("SELECT COUNT(*) FROM USAGradeMaster WHERE GradeTypeId=801 AND GradeName IN ('A1', 'A2')"))
    End Sub
End Class
