Imports System.IO
Imports Xunit

''' <summary>
''' SMS jobs against the stand-in SMS provider (stubs/WebServer on port 80 for the
''' provider names that test.sh maps to 127.0.0.1). Each test starts behind the licence check with
''' the patch and sets the SMS option itself; the seeded active SMS pack is provider MOB
''' (user.gjsms.net) with the password 2468. The report tests press the report's own SMS button, answer
''' the SMS sign-in, choose the report's seeded format and press Send (SendWithFormat); the provider's store then holds
''' what each parent received.
''' </summary>
Public Class SmsTests
    Implements IClassFixture(Of WebServerFixture), IDisposable
    ''' <summary>
    ''' The fixture is shared by every test in this class, while xUnit builds a new SmsTests
    ''' instance for each test; it supplies the provider's Store directory and PointParams.
    ''' </summary>
    Private ReadOnly web As WebServerFixture
    ''' <summary>
    ''' WithEvents lets loginTimer_Tick attach through Handles. The timer stays Nothing in tests
    ''' that never sign in, and each test that needs it assigns a fresh one.
    ''' </summary>
    Private WithEvents loginTimer As Timer
    ''' <summary>
    ''' The passwords are typed in queue order, one per visible sign-in, so a test can queue a wrong
    ''' password ahead of the right one.
    ''' </summary>
    Private ReadOnly loginPasswords As New Queue(Of String)
    ''' <summary>
    ''' This is a re-entry guard for loginTimer_Tick while a sign-in's OK click is still being
    ''' handled.
    ''' </summary>
    Private loginBusy As Boolean
    ''' <summary>
    ''' This holds every balance label text the timer saw, oldest first; BalanceLink reads the last
    ''' one.
    ''' </summary>
    Private ReadOnly balancesShown As New List(Of String)

    Public Sub New(ByVal fixture As WebServerFixture)
        web = fixture
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only tests that started a timer have one to dispose, hence the Nothing check.
        If loginTimer IsNot Nothing Then loginTimer.Dispose()
    End Sub

    Private Sub Start()
        StartPatched()
        ' MainMenu's load reads the option from the licence settings (setOptionals): set after it.
        Dim menu As Form = Global.RALLEREL.My.MyProject.Forms.MainMenu
        If Not menu.Visible Then menu.Show()
        ' The SMS option is forced on here so the reports offer their SMS buttons regardless of
        ' what the menu's load read.
        gISSMSOption = True
        web.PointParams()
    End Sub

    ''' <summary>Types the next queued password into the SMS sign-in (frmSMSUserLogin) when it shows, and presses OK.</summary>
    Private Sub loginTimer_Tick(sender As Object, e As EventArgs) Handles loginTimer.Tick
        ' The timer closes any visible balance dialog and records its label before the sign-in
        ' checks below. A balance dialog raised by a report's link is therefore closed even when
        ' no password is queued.
        Dim shown As frmShowSMSBalance = Application.OpenForms.OfType(Of frmShowSMSBalance).FirstOrDefault(Function(f) f.Visible)
        If shown IsNot Nothing Then
            balancesShown.Add(shown.lblBalance.Text)
            shown.btnClose.PerformClick()
        End If
        ' Once the queue is empty, ticks only handle balance dialogs. While loginBusy is set, a
        ' tick that fires again inside the OK click's own message handling does nothing, so a
        ' second password cannot be typed into the same sign-in mid-click.
        If loginBusy OrElse loginPasswords.Count = 0 Then Return
        Dim login As frmSMSUserLogin = Application.OpenForms.OfType(Of frmSMSUserLogin).FirstOrDefault(Function(f) f.Visible)
        ' If no sign-in is visible yet, the password stays queued for a later tick.
        If login Is Nothing Then Return
        loginBusy = True
        login.txtPassword.Text = loginPasswords.Dequeue()
        login.btnOK.PerformClick()
        ' The flag is cleared only after PerformClick returns, i.e. after the sign-in has judged
        ' the password.
        loginBusy = False
    End Sub

    ''' <summary>
    ''' This reads the credits the provider has left from its store, so the balance test has a value
    ''' to compare against.
    ''' </summary>
    Private Function CreditsLeft() As Integer
        Dim f As String = Path.Combine(web.Store, "sms", "credits.txt")
        ' With no credits file the expected balance is 100. A file holding anything but an integer
        ' makes CInt throw.
        Return If(File.Exists(f), CInt(File.ReadAllText(f).Trim()), 100)
    End Function

    <Fact>
    Public Sub SmsLogin_AcceptsOnlyTheStoredPasswordOfTheActivePack()
        Start()
        ' The wrong password 1357 is queued first and the active pack's 2468 second. The first
        ' must be refused and the dialog must stay open for the next tick.
        loginPasswords.Enqueue("1357")
        loginPasswords.Enqueue("2468")
        ' This is a Forms timer, so its Tick runs on the UI thread inside ShowDialog's modal loop
        ' below.
        loginTimer = New Timer With {.Interval = 100}
        loginTimer.Start()
        Dim login = Global.RALLEREL.My.MyProject.Forms.frmSMSUserLogin

        ' ShowDialog returns only after a password is accepted. If every queued password were
        ' refused, the test would hang here.
        login.ShowDialog()

        Assert.Contains("Invalid Password", Messages)
        ' The timer never types a user name, so "school" is whatever the sign-in itself filled in.
        Assert.Equal("school", login.txtUserName.Text)
        ' pwdValid is 1 only because the second, correct password was accepted after the refusal.
        Assert.Equal(1, login.pwdValid)
        login.Dispose()
    End Sub

    ''' <summary>Presses the report's SMS balance link (a LinkLabel: its handler is invoked) and returns the balance the dialog showed.</summary>
    Private Function BalanceLink(frm As Form) As Integer
        ' The handler is private, so it is found by reflection and given Nothing for both sender
        ' and event args. The balance dialog it opens is closed by loginTimer_Tick, which must
        ' therefore already be running. Otherwise balancesShown is empty and Last throws.
        frm.GetType().GetMethod("lnkSMSBal_LinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {Nothing, Nothing})
        Return CInt(balancesShown.Last())
    End Function

    ''' <summary>
    ''' Class X, division A: Anu (parent's mobile 9876543210) 18/25, Biju (09876543211) 20/25 and Chinnu
    ''' (a wrong number, 98765) 15/25 in Maths, Periodic Test PT 1 of Term 1 (Part 1).
    ''' </summary>
    Private Sub StartWithMarks()
        ' Every seeded id is 9xx or 9xxx, and each later table points back at the rows above it.
        ' All three students are in course 901 and division 901.
        Start()
        Exec("INSERT INTO Courses (CourseID, Description, CourseOrder) VALUES (?,?,?)", 901, "Class X", 1)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder) VALUES (?,?,?,?)", 901, 901, "A", 1)
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus, GName, GMobileno) VALUES (?,?,?,?,?,?,?,?,?)", 9001, "9001", "Anu", 1, 901, 901, False, "Ravi", "9876543210")
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus, GName, GMobileno) VALUES (?,?,?,?,?,?,?,?,?)", 9002, "9002", "Biju", 2, 901, 901, False, "Mini", "09876543211")
        ' The parent's mobile 98765 is too short to be a valid number. The report tests expect it
        ' to be refused before sending, giving 2 sent out of 3.
        Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, TerminationStatus, GName, GMobileno) VALUES (?,?,?,?,?,?,?,?,?)", 9003, "9003", "Chinnu", 3, 901, 901, False, "Raji", "98765")
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 901, "Scale")
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9011, 1, "A", 901, 2, 75, 100)
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", 901, 901, CInt(gcnstPart1Id), 901, "M")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 901, "Maths", "MAT", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 901, 901, 901, 1, "Y")
        Exec("INSERT INTO USAAssessmentMaster (AssessmentId, AssessmentName, AssessmentShort, AssessmentType) VALUES (?,?,?,?)", 901, "Periodic Test", "PT", "I")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 901, 901, 901, 100, 1, "Y")
        Exec("INSERT INTO USATermMaster (TermId, TermName, TermOrder) VALUES (?,?,?)", 901, "Term 1", 1)
        Exec("INSERT INTO USATrialMaster (TrialId, TrialName, AssessmentId) VALUES (?,?,?)", 901, "PT 1", 901)
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", 901, 901, 901, 901, 1, 25)
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 901, 901, 901, 901)
        Exec("INSERT INTO USATrialEntryBy (TrialEntryById, TrialEntryId, DivisionId, UserId, EntryDate) VALUES (?,?,?,?,?)", 901, 901, 901, 1, Date.Today)
        ' MarkInPer is the mark over the trial's maximum of 25: 18/25 = 72, 20/25 = 80 and 15/25 =
        ' 60. Grade 9011 (A) covers 75–100, but the grade is stored here as given, not derived.
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 9001, 901, 9001, 18, 72, 9011, "P")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 9002, 901, 9002, 20, 80, 9011, "P")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, Mark, MarkInPer, GradeId, Attendance) VALUES (?,?,?,?,?,?,?)", 9003, 901, 9003, 15, 60, 9011, "P")
    End Sub

    ''' <summary>
    ''' picks alternates combo and value, so an odd count makes picks(i + 1) throw. Each combo
    ''' becomes the active control before its value is set. DoEvents lets its change handling finish
    ''' before the next pick, which matters when a later combo's items depend on an earlier choice.
    ''' </summary>
    Private Shared Sub Choose(frm As Form, ParamArray picks() As Object)
        For i As Integer = 0 To picks.Length - 1 Step 2
            frm.ActiveControl = CType(picks(i), ComboBox)
            CType(picks(i), ComboBox).SelectedValue = picks(i + 1)
            Application.DoEvents()
        Next
    End Sub

    Private Shared Function FormatId(rptName As String, formatName As String) As Object
        ' The format row must already be seeded in CustomSMSFormat under this report name and
        ' format name; otherwise Rows(0) throws.
        Return getDataTable("SELECT FormatId FROM CustomSMSFormat WHERE RptName=" & strSQL(rptName) & " AND FormatName=" & strSQL(formatName), conReg, Nothing).Rows(0)(0)
    End Function

    <Fact>
    Public Sub ToolReport_SmsButtonSendsEachChosenStudentsMarksRefusesAWrongNumberAndTheBalanceDrops()
        StartWithMarks()
        ' This adds tool Oral (max 10) to the Maths trial, with Oral marks of 8, 6 and 5 for Anu,
        ' Biju and Chinnu.
        Exec("INSERT INTO USAToolMaster (ToolId, ToolName) VALUES (?,?)", 901, "Oral")
        Exec("INSERT INTO USACourseSubjectTrialTool (CourseSubjectTrialToolId, CourseSubjectTrialId, ToolId, MaxMark, ToolOrder, ShowToolInReportCard) VALUES (?,?,?,?,?,?)", 901, 901, 901, 10, 1, "Y")
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark, MarkInPer, GradeId) VALUES (?,?,?,?,?,?)", 9001, 9001, 901, 8, 80, 9011)
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark, MarkInPer, GradeId) VALUES (?,?,?,?,?,?)", 9002, 9002, 901, 6, 60, 9011)
        Exec("INSERT INTO USAToolMarkEntryDet (ToolEntryDetId, TrialEntryDetId, CourseSubjectTrialToolId, Mark, MarkInPer, GradeId) VALUES (?,?,?,?,?,?)", 9003, 9003, 901, 5, 50, 9011)
        ' One password is queued for the sign-in that pressing btnSMS raises. The same timer also
        ' closes the balance dialogs opened by BalanceLink.
        loginPasswords.Enqueue("2468")
        loginTimer = New Timer With {.Interval = 100}
        loginTimer.Start()
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmToolRpt)
        ' The picks run course → division → part → subject → assessment → term → trial, the order
        ' in which the report's selections narrow.
        Choose(frm, frm.cboCourse, 901, frm.CboDivison, 901, frm.cboPart, CInt(gcnstPart1Id), frm.cboSubject, 901, frm.cboAssessment, 901, frm.cboTerm, 901, frm.cboTrial, 901)
        frm.btnView.PerformClick()
        frm.ActiveControl = frm.chkSelectAll
        ' Every listed student is ticked, so all three are chosen for sending.
        frm.chkSelectAll.Checked = True
        ' The balance is read before sending, so the drop can be measured.
        Dim before As Integer = BalanceLink(frm)

        frm.btnSMS.PerformClick()
        ' If the send tab never appears, the failure message lists the messages the form raised
        ' instead.
        Assert.True(frm.tbSendSms.Visible, String.Join(" | ", Messages))
        frm.ActiveControl = frm.cmbFormat
        frm.cmbFormat.SelectedValue = FormatId("frmToolRpt", "Tool Mark Entry Report")
        frm.btnSend.PerformClick()

        ' Chinnu's number (98765) is refused before sending: no message, no credit spent.
        Assert.Contains("Message has been sent to 2 out of 3 number(s).", Messages)
        ' Each provider line holds the number between tabs. The report path sends 9876543210 as
        ' 919876543210, and the leading 0 of 09876543211 becomes 91, giving 919876543211.
        Dim lines = File.ReadAllLines(Path.Combine(web.Store, "sms", "messages.txt"))
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543210" & vbTab) AndAlso l.Contains("Anu") AndAlso l.Contains("Oral: 8/10"))
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543211" & vbTab) AndAlso l.Contains("Biju") AndAlso l.Contains("Oral: 6/10"))
        Assert.DoesNotContain(lines, Function(l) l.Contains("Chinnu"))
        ' One credit is spent per message actually sent: two numbers passed, so the balance falls
        ' by 2.
        Assert.Equal(before - 2, BalanceLink(frm))
        frm.Close()
    End Sub

    <Fact>
    Public Sub AssessmentReport_SmsButtonSendsEachChosenStudentsScoreSheet()
        StartWithMarks()
        loginPasswords.Enqueue("2468")
        loginTimer = New Timer With {.Interval = 100}
        loginTimer.Start()
        ' A new instance is opened here, not the default form instance the other reports use.
        Dim frm = Open(New frmTrialMarkEntryRpt)
        Choose(frm, frm.cboCourse, 901, frm.CboDivison, 901, frm.cboSubject, 901, frm.cboAssessment, 901, frm.cboTerm, 901, frm.cboTrial, 901)
        frm.btnView.PerformClick()
        frm.ActiveControl = frm.chkSelectAll
        frm.chkSelectAll.Checked = True

        frm.btnSMS.PerformClick()
        Assert.True(frm.tbSendSms.Visible, String.Join(" | ", Messages))
        ' chkScore is ticked so each message carries the score, checked below as MAT-18/25 and
        ' MAT-20/25.
        frm.chkScore.Checked = True
        frm.ActiveControl = frm.cmbFormat
        frm.cmbFormat.SelectedValue = FormatId("frmTrialMarkEntryRpt", "Assessment Mark Entry Report")
        frm.btnSend.PerformClick()

        Assert.Contains("Message has been sent to 2 out of 3 number(s).", Messages)
        Dim lines = File.ReadAllLines(Path.Combine(web.Store, "sms", "messages.txt"))
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543210" & vbTab) AndAlso l.Contains("Anu") AndAlso l.Contains("MAT-18/25"))
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543211" & vbTab) AndAlso l.Contains("Biju") AndAlso l.Contains("MAT-20/25"))
        frm.Close()
    End Sub

    ''' <summary>Presses the report's SMS button, chooses its seeded format and presses Send; returns what the provider received.</summary>
    Private Function SendWithFormat(frm As Form, formatName As String, ParamArray ticks() As String) As String()
        ' Controls are found by name anywhere in the form's tree, because SendWithFormat takes a
        ' plain Form. A missing name makes First throw.
        Dim c = Function(name As String) frm.Controls.Find(name, True).First()
        ' Each call starts its own timer with one queued password for the sign-in that btnSMS
        ' raises.
        loginPasswords.Enqueue("2468")
        loginTimer = New Timer With {.Interval = 100}
        loginTimer.Start()
        frm.ActiveControl = c("chkSelectAll")
        CType(c("chkSelectAll"), CheckBox).Checked = True
        CType(c("btnSMS"), Button).PerformClick()
        Assert.True(c("tbSendSms").Visible, String.Join(" | ", Messages))
        ' ticks names extra checkboxes on the send tab, such as chkScore or ChkPerentage, that
        ' select which columns the message includes.
        For Each tick As String In ticks
            CType(c(tick), CheckBox).Checked = True
        Next
        frm.ActiveControl = c("cmbFormat")
        ' The form's Name serves as RptName, so it must match the report's seeded CustomSMSFormat
        ' row.
        CType(c("cmbFormat"), ComboBox).SelectedValue = FormatId(frm.Name, formatName)
        CType(c("btnSend"), Button).PerformClick()
        ' The whole provider store is returned, so callers search it for their lines rather than
        ' counting them.
        Return File.ReadAllLines(Path.Combine(web.Store, "sms", "messages.txt"))
    End Function

    <Fact>
    Public Sub GeneralTabulation_SmsButtonSendsEachChosenStudentsPercentages()
        StartWithMarks()
        ' The tabulation starts its selection from a section, so course 901 is given section 901
        ' before the form opens.
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (?,?,?)", 901, "High", 1)
        Exec("UPDATE Courses SET SectionID=? WHERE CourseID=?", 901, 901)
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmGeneralTabulationRpt)
        ' The assessment-wise option is set before the combos are chosen.
        frm.rbnAssess.Checked = True
        Choose(frm, frm.cboSection, 901, frm.cboCourse, 901, frm.CboDivison, 901, frm.cboTerm, 901, frm.CboAssessType, 901)
        frm.btnView.PerformClick()

        Dim lines = SendWithFormat(frm, "Tabulation Analysis", "chkScore", "ChkPerentage")
        ' Anu's 18 of 25 was seeded as 72 percent, and the tabulation reports it as score 72/100
        ' with percentage 72.
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543210" & vbTab) AndAlso l.Contains("Score sheet of your child Anu  for PT 1") AndAlso l.Contains("[Score, Perc.][72/100, 72]"))
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543211" & vbTab) AndAlso l.Contains("Score sheet of your child Biju  for PT 1") AndAlso l.Contains("[Score, Perc.][80/100, 80]"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub TermPromotionReport_SmsButtonSendsEachChosenStudentsTermMarks()
        StartWithMarks()
        ' Course 901 is set to the overall promotion method before the final results are seeded.
        Exec("INSERT INTO USACoursePromotionSetting (PromotionSettingId, CourseId, PromotionMethod) VALUES (?,?,?)", 901, 901, CInt(genumPromotionMethod.proMtOverAll))
        ' Final rows are seeded only for Anu and Biju. Each row's id reuses the admission number,
        ' so FinalId, FinalTermId and FinalAssessmentId line up per student.
        For Each s In {New With {.Adm = 9001, .Mark = 18, .Per = 72}, New With {.Adm = 9002, .Mark = 20, .Per = 80}}
            Exec("INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", s.Adm, 901, s.Adm)
            Exec("INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, InternalMark, InternalMaxMark, InternalMarkInPer, InternalGradeId, TermMark, TermMaxMark, TermMarkInPer, TermGradeId, PromotionGradeId) VALUES (?,?,?,?,?,?,?,?,?,?,?,?)",
                 s.Adm, s.Adm, 901, s.Mark, 25, s.Per, 9011, s.Mark, 25, s.Per, 9011, 9011)
            Exec("INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, Attendance, Mark, MaxMark, AssessmentGradeId) VALUES (?,?,?,?,?,?,?)", s.Adm, s.Adm, 901, "P", s.Mark, 25, 9011)
        Next
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmTermPromotionRpt)
        ' Only course, division and term are chosen; the term report covers every subject.
        Choose(frm, frm.cboCourse, 901, frm.CboDivison, 901, frm.cboTerm, 901)
        frm.btnView.PerformClick()

        Dim lines = SendWithFormat(frm, "Term Report - Promotion Based", "chkScore", "ChkPerentage")
        ' This checks subject, score over the term maximum, and percentage, for example MAT,
        ' 18/25, 72.
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543210" & vbTab) AndAlso l.Contains("Marks of Anu  as Follows:- (Sub.,Score,Perc.)(MAT, 18/25, 72)"))
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543211" & vbTab) AndAlso l.Contains("Marks of Biju  as Follows:- (Sub.,Score,Perc.)(MAT, 20/25, 80)"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub CoScholasticReport_SmsButtonSendsEachChosenStudentsGrade()
        StartWithMarks()
        ' A second grade B is added for 0–74.99 beside A's 75–100, so the two students can receive
        ' different grades.
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9012, 2, "B", 901, 1, 0, 74.99)
        ' Part 2 uses entry method "G" instead of Part 1's "M". Its rows below store only a grade,
        ' with no mark.
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", 902, 901, CInt(gcnstPart2Id), 901, "G")
        Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", 906, "Art", "ART", "N")
        Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", 906, 902, 906, 1, "Y")
        Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", 906, 906, 901, 100, 1, "Y")
        Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", 906, 906, 901, 901, 1, 2)
        Exec("INSERT INTO USATrialMarkEntry (TrialEntryId, CourseSubjectTrialId, CourseSubjectId, TermId) VALUES (?,?,?,?)", 906, 906, 906, 901)
        ' Anu is graded A (9011) and Biju B (9012) in Art. Chinnu has no row here.
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, GradeId, Attendance) VALUES (?,?,?,?,?)", 9061, 906, 9001, 9011, "P")
        Exec("INSERT INTO USATrialMarkEntryDet (TrialEntryDetId, TrialEntryId, AdmissionNo, GradeId, Attendance) VALUES (?,?,?,?,?)", 9062, 906, 9002, 9012, "P")
        Dim frm = Open(Global.RALLEREL.My.MyProject.Forms.frmco_scholasticAssessmentRpt)
        Choose(frm, frm.cboCourse, 901, frm.CboDivison, 901, frm.cboPart, CInt(gcnstPart2Id), frm.cboSubject, 906, frm.cboAssessment, 901, frm.cboTerm, 901, frm.cboTrial, 901)
        frm.btnView.PerformClick()

        ' No extra checkboxes are ticked; the grade alone makes up the message, e.g. (ART,A).
        Dim lines = SendWithFormat(frm, "Co-Scholastic Assessment Mark Entry Report")
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543210" & vbTab) AndAlso l.Contains("Marks of Anu  as Follows:- (Sub.,Gr.)(ART,A)"))
        Assert.Contains(lines, Function(l) l.Contains(vbTab & "919876543211" & vbTab) AndAlso l.Contains("Marks of Biju  as Follows:- (Sub.,Gr.)(ART,B)"))
        frm.Close()
    End Sub

    <Fact>
    Public Sub SmsBalance_ShowsWhatTheProviderHasLeft()
        Start()
        Dim balance = Global.RALLEREL.My.MyProject.Forms.frmShowSMSBalance
        ' The balance form is shown modelessly, so the timer is not needed, and its label is
        ' filled by the time Show returns.
        balance.Show()
        ' This passes only when the label equals the provider's stored credits, or 100 when none
        ' are stored.
        Assert.Equal(CStr(CreditsLeft()), balance.lblBalance.Text)
        balance.Close()
    End Sub

    <Fact>
    Public Sub SmsPack_SendsOneMessagePerNumberAndTheBalanceDrops()
        Start()
        Dim sms As New clsSMSPack
        ' showSMSBalance must succeed before smsBal is read as the starting balance.
        Assert.True(sms.showSMSBalance())
        Dim before As Long = sms.smsBal
        ' A number containing a space is rejected and ten plain digits are accepted.
        Assert.False(checkMobileValid("98765 43210"))
        Assert.True(checkMobileValid("9876543210"))

        ' sendSMSGeneral sends the number exactly as given. The provider stores 9876543210 with no
        ' prefix added, unlike the reports' 919876543210.
        Assert.True(sms.sendSMSGeneral("9876543210", "Dear parent, Anu scored 18/25 in PT 1"))
        Assert.True(sms.sendSMSGeneral("919876543211", "Dear parent, Biju scored 20.5/25 in PT 1"))

        Dim lines = File.ReadAllLines(Path.Combine(web.Store, "sms", "messages.txt"))
        ' The line's tail is tab-separated: provider MOB, number, SCHOOL, then the message text.
        Assert.Contains(lines, Function(l) l.EndsWith(vbTab & "MOB" & vbTab & "9876543210" & vbTab & "SCHOOL" & vbTab & "Dear parent, Anu scored 18/25 in PT 1"))
        Assert.Contains(lines, Function(l) l.EndsWith(vbTab & "919876543211" & vbTab & "SCHOOL" & vbTab & "Dear parent, Biju scored 20.5/25 in PT 1"))
        Assert.True(sms.showSMSBalance())
        ' The two messages cost one credit each, so the balance read again falls by 2.
        Assert.Equal(before - 2, sms.smsBal)
    End Sub
End Class
