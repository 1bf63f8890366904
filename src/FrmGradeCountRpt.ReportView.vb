' Builds and shows a grade count report for a chosen section, course, division, part, term and
' subject. viewReport validates the combos through isValidView, fills DtRpt through FillDTData,
' then collects header values in the Ht hashtable and hands the table and Ht to ViewRpt.
' Set_Param_General and EmptyParamFill share the Str1 to Str4 slots, so every header filter line
' reaches the report under a fixed key. GetSubjectCount runs a count query chosen by the
' assessment mode. KeyDown handlers move focus on Enter, and SelectedIndexChanged handlers refill
' dependent combos when the user changes a selection.
Imports System.Data.OleDb
Imports System.Math

Partial Public Class FrmGradeCountRpt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks run top to bottom and stop at the first failure, focusing that control and showing
    ''' its message, so only one problem is reported per click. A SelectedValue of -99999 fails the
    ''' check, and the student, assessment and grade checks apply only when their matching radio
    ''' button is checked.
    ''' </summary>
    Private Function isValidView()
        If cboSection.SelectedValue = -99999 Then
            cboSection.Select()
            uMsgE("Select Section")
            Return False
        ElseIf cboCourse.SelectedValue = -99999 Then
            cboCourse.Select()
            uMsgE("Select Course")
            Return False
        ElseIf CboDivison.SelectedValue = -99999 Then
            CboDivison.Select()
            uMsgE("Select Divison")
            Return False
        ElseIf CboPart.SelectedValue = -99999 Then
            CboPart.Select()
            uMsgE("Select Part")
            Return False
        ElseIf cboTerm.SelectedValue = -99999 Then
            cboTerm.Select()
            uMsgE("Select Term")
            Return False
        ElseIf cboSubject.SelectedValue = -99999 Then
            cboSubject.Select()
            uMsgE("Select Subject")
            Return False
        ElseIf rbnStudent.Checked And CboStudent.SelectedValue = -99999 Then
            CboStudent.Select()
            uMsgE("Select Student")
            Return False
        ElseIf CboAssessType.SelectedValue = -99999 And rbnAssess.Checked Then
            uMsgE("Select Assessment")
            CboAssessType.Focus()
            Return False
        ElseIf CboAssessType.SelectedValue = -99999 And rbnPeriAssess.Checked Then
            uMsgE("Select Periodic Assessment Group")
            CboAssessType.Focus()
            Return False
        ElseIf rbnEqual.Checked And CboGrade.SelectedValue = -99999 Then
            uMsgE("Select Grade")
            CboGrade.Focus()
            Return False
        ElseIf txtGradeNo.Text = "0" Then
            uMsgE("Grade count could not be zero.")
            txtGradeNo.Focus()
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Puts a header line into the first of Str1 to Str4 that is still empty and adds it to Ht
    ''' under the matching key. viewReport makes at most one call per group (assessment, subject,
    ''' student, gender), so at most four lines are placed. Example: assessment, subject and Male
    ''' gender give Str1 = "Assessment : ...", Str2 = "Subject : ..." and Str3 = "Gender : Male",
    ''' and EmptyParamFill then adds Str4 as "".
    ''' </summary>
    Private Sub Set_Param_General(ByVal Str As String)
        If Str1 = "" Then
            Str1 = Str
            Ht.Add("Str1", Str1)
        ElseIf Str2 = "" Then
            Str2 = Str
            Ht.Add("Str2", Str2)
        ElseIf Str3 = "" Then
            Str3 = Str
            Ht.Add("Str3", Str3)
        ElseIf Str4 = "" Then
            Str4 = Str
            Ht.Add("Str4", Str4)
        End If
    End Sub
    Private Sub viewReport()
        Dim dt As New DataTable
        ' Ht is rebuilt on each view because Hashtable.Add throws on a duplicate key, and every
        ' parameter below is added exactly once.
        Ht = New Hashtable
        ' The viewer stays hidden on every early exit and is shown again only just before ViewRpt.
        rvGradeCountRpt.Visible = False

        If isValidView() = False Then Exit Sub
        ' FillDTData is expected to leave its result in DtRpt; a Nothing table and an empty table
        ' both lead to the same message.
        FillDTData()

        If DtRpt IsNot Nothing Then
            If DtRpt.Rows.Count = 0 Then
                uMsgE("No Data In Specified Condition")
                Exit Sub
            End If
        Else
            uMsgE("No Data In Specified Condition")
            Exit Sub
        End If

        ' The report needs at least one row with a nonzero Count_Grade, but dt below still passes
        ' the whole DtRpt, zero rows included, to the report.
        Dim Rs() As DataRow = DtRpt.Select("Count_Grade <>0")
        If Rs.Length = 0 Then
            uMsgE("No Data In Specified Condition")
            Exit Sub
        End If

        Dim rptName As String = "Grade Count Report"

        dt = DtRpt
        If dt.Rows.Count > 0 Then
            Ht.Add("StrSchool", gSchoolFirstName + " " + gSchoolSecondName)
            Ht.Add("StrPlace", gSchoolPlace)
            Ht.Add("StrRptName", rptName)

            ' A division value of -9999 labels the header with the course instead of the division.
            If CboDivison.SelectedValue = -9999 Then
                Ht.Add("StrCou_Divi_Data", cboCourse.Text)
                Ht.Add("StrCou_Divi", "Course")
            Else
                Ht.Add("StrCou_Divi_Data", CboDivison.Text)
                Ht.Add("StrCou_Divi", "Division")
            End If

            ' Part and term headers are added only when the value is neither -99999 nor -9999, so
            ' a report may lack StrPart or StrTerm.
            If CboPart.SelectedValue <> -99999 And CboPart.SelectedValue <> -9999 Then
                Ht.Add("StrPart", CboPart.Text)
            End If
            If cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue <> -9999 Then
                Ht.Add("StrTerm", cboTerm.Text)
            End If

            If rbnAssess.Checked And CboAssessType.SelectedValue <> -99999 Then
                Set_Param_General("Assessment : " + CboAssessType.Text)
            ElseIf rbnPeriAssess.Checked And CboAssessType.SelectedValue <> -99999 Then
                Set_Param_General("Periodic Assessment Group : " + CboAssessType.Text)
            End If

            If cboSubject.SelectedValue <> -99999 And cboSubject.SelectedValue <> -9999 Then
                Set_Param_General("Subject : " + cboSubject.Text)
            End If

            If rbnStudent.Checked = True And CboStudent.SelectedValue <> -99999 And CboStudent.SelectedValue <> -9999 Then
                Set_Param_General("Student : " + CboStudent.Text)
            End If
            If GrpGender.Enabled = True And rbnMale.Checked = True Then
                Set_Param_General("Gender : Male")
            ElseIf GrpGender.Enabled = True And rbnFemale.Checked = True Then
                Set_Param_General("Gender : Female")
            End If
            ' Str5 is always added, as the note or as "", and the note is left out for periodic
            ' assessment groups.
            If ChkPromotionBased.Checked = True And rbnPeriAssess.Checked = False Then
                Ht.Add("Str5", "* Analysis based on Promotion Based subjects only.")
            Else
                Ht.Add("Str5", "")
            End If

            ' The student total is the item count of CboStudent minus one, so 31 items give 30.
            Ht.Add("IntTotalStudents", CboStudent.Items.Count - 1)

            Dim intSubCount As Integer = GetSubjectCount()
            Ht.Add("IntTotalSubjects", intSubCount)

            ' Only the checked report-type radio adds IntSubject, StrReportType, StrTotalNo and
            ' IntDivisionwise; student-wise shows the subject count from GetSubjectCount in place
            ' of the student total.
            If rbnCourse.Checked Then
                Ht.Add("IntSubject", 1)
                Ht.Add("StrReportType", "Course - wise")
                Ht.Add("StrTotalNo", "Total No.of Students : " & CboStudent.Items.Count - 1)
                Ht.Add("IntDivisionwise", 0)

            ElseIf rbnDivision.Checked Then
                Ht.Add("IntSubject", 1)
                Ht.Add("StrReportType", "Division - wise")
                Ht.Add("StrTotalNo", "Total No.of Students : " & CboStudent.Items.Count - 1)
                Ht.Add("IntDivisionwise", 1)

            ElseIf rbnStudent.Checked Then
                Ht.Add("IntSubject", 0)
                Ht.Add("StrReportType", "Student - wise")
                Ht.Add("StrTotalNo", "Total No.of Subjects - " & intSubCount)
                Ht.Add("IntDivisionwise", 0)
            End If

            rvGradeCountRpt.Visible = True
            ' Must run after every Set_Param_General call; it only fills slots still empty, so
            ' each of Str1 to Str4 ends up in Ht once.
            EmptyParamFill()
            ViewRpt(rvGradeCountRpt, dt, "dsGradeCountRpt", "rdlcGradeCountRpt.rdlc", Ht)
        Else
            uMsgE("No Data for Specified Condition")
        End If
    End Sub
    ''' <summary>
    ''' Adds an empty value for each unused slot so the report receives every Str1 to Str4 key even
    ''' when fewer filters were chosen.
    ''' </summary>
    Private Sub EmptyParamFill()
        If Str1 = "" Then
            Ht.Add("Str1", "")
        End If
        If Str2 = "" Then
            Ht.Add("Str2", "")
        End If
        If Str3 = "" Then
            Ht.Add("Str3", "")
        End If
        If Str4 = "" Then
            Ht.Add("Str4", "")
        End If
    End Sub
    ''' <summary>
    ''' Counts subjects for the chosen part and term by building SQL text from combo values and
    ''' passing a table or subquery, a select expression and a condition to getValue. If none of the
    ''' three assessment radios is checked Cnt stays "" and CInt throws.
    ''' </summary>
    Private Function GetSubjectCount() As Integer
        Dim Cnt As String = ""
        ' " 1=1" keeps the trailing "And " & Cond2 valid when no promotion filter applies.
        Dim Cond2 As String = " 1=1"
        If rbnAssess.Checked = True Then
            If ChkPromotionBased.Checked = True Then
                Cond2 = "USACourseSubjectAssessment.ConsiderPromotion = 'Y'"
            End If
            ' Counts joined rows of subject, assessment and trial for one trial id, part and term,
            ' without grouping by subject.
            Cnt = getValue("(USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId ", "Count(USACourseSubject.CourseSubjectId) AS TotalSubjects", "USACourseSubjectTrial.TrialId = " & CboAssessType.SelectedValue & " And USACourseSubject.CoursePartId =" & CboPart.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And " & Cond2, Nothing, Nothing)
        ElseIf rbnPeriAssess.Checked = True Then
            ' Here an unchecked promotion box filters to 'N' rather than dropping the filter,
            ' unlike the other two branches.
            If ChkPromotionBased.Checked = True Then
                Cond2 = "((USACourseSubjectAssessment.ConsiderPromotion) = 'Y')"
            Else
                Cond2 = "((USACourseSubjectAssessment.ConsiderPromotion) = 'N')"
            End If
            ' The inner query groups by CourseSubjectId, giving one row per subject for the
            ' periodic assessment, term, part and course, and the outer Count counts those rows.
            Cnt = getValue("(SELECT USACourseSubject.CourseSubjectId AS Count_Sub
                FROM (USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACoursePeriodicAssessment INNER JOIN USACourseSubjectAssessment ON USACoursePeriodicAssessment.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON (USACoursePart.CourseId = USACoursePeriodicAssessment.CourseId) AND (USACoursePart.CoursePartId = USACourseSubject.CoursePartId)) 
                INNER JOIN USACourseSubjectTrial ON (USACourseSubjectTrial.TermId = USACoursePeriodicAssessment.TermId) AND (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)
                WHERE (((USACoursePeriodicAssessment.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubject.CoursePartId)=" & CboPart.SelectedValue & ") AND ((USACoursePeriodicAssessment.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ") AND ((USACoursePeriodicAssessment.CourseId)=" & cboCourse.SelectedValue & ") And " & Cond2 & ")
                GROUP BY USACourseSubject.CourseSubjectId) AS A", "Count(A.Count_Sub) AS TotalSubjects", " 1=1 ", Nothing, Nothing)
        ElseIf rbnTerm.Checked = True Then
            If ChkPromotionBased.Checked = True Then
                Cond2 = "USACourseSubjectAssessment.ConsiderPromotion = 'Y'"
            End If
            ' For a part other than gcnstPart1Id the plain join is counted; otherwise subjects
            ' must also have a USACourseFinalSetting row, and grouping counts each subject once.
            If MainPartId <> gcnstPart1Id Then
                Cnt = getValue("(USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId ", "Count(USACourseSubject.CourseSubjectId) AS TotalSubjects", " USACourseSubject.CoursePartId =" & CboPart.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And " & Cond2, Nothing, Nothing)
            Else
                Cnt = getValue("(Select USACourseSubject.CourseSubjectId
                FROM((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseFinalSetting On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId
                WHERE  USACourseSubject.CoursePartId =" & CboPart.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And " & Cond2 & "
                GROUP BY USACourseSubject.CourseSubjectId) A", "Count(CourseSubjectId) AS TotalSubjects", "1=1", Nothing, Nothing)
            End If
        End If
        Return CInt(Cnt)
    End Function
    ''' <summary>
    ''' The grade count box is shown only for student-wise reports with a grade value other than
    ''' -9999; hiding it clears the text so isValidView's zero check passes.
    ''' </summary>
    Private Sub ShowGradeOption()
        If rbnStudent.Checked And CboGrade.SelectedValue <> -9999 Then
            BtnGradeno.Visible = True
            txtGradeNo.Visible = True
        Else
            BtnGradeno.Visible = False
            txtGradeNo.Visible = False
            txtGradeNo.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Accepts digits only while the text with the new digit appended at the end stays at most
    ''' 1000, and always lets backspace through. Example: "100" plus "5" gives "1005", which
    ''' compares above 1000, so the key is swallowed.
    ''' </summary>
    Function PercentageTextBox(ByVal txt As TextBox, ByVal IntegerTextBox As Boolean, ByVal e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal decimalPlace As Integer = 2, Optional ByVal NetgativeSign As Boolean = False) As Boolean
        If IsNumeric(e.KeyChar) Then
            ' The string concatenation is converted to a number for the comparison, and the check
            ' assumes the caret is at the end of the text.
            If txt.Text & e.KeyChar > 1000 Then
                e.Handled = True
            End If
        ElseIf e.KeyChar = vbBack Then

        Else
            e.Handled = True
        End If
    End Function
    Private Sub FrmGradeCountRpt_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' LoadFlag is True only while init runs; if init throws, the catch leaves it True.
            LoadFlag = True

            init()

            LoadFlag = False
            cboSection.Focus()
            cboSection.Select()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub
    Private Sub btnRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnRefresh.Click
        Try
            Cursor = Cursors.WaitCursor

            refreshForm()

            cboSection.Focus()
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            Cursor = Cursors.WaitCursor
            Close()
            ' Reached after Close returns, restoring the cursor on the form being closed.
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub cboSection_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboSection.KeyDown
        ' Key value 13 is Enter; these handlers walk focus through section, course, division,
        ' part, term and subject in that order.
        If e.KeyValue = 13 Then
            cboCourse.Focus()
        End If
    End Sub
    Private Sub cboCourse_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = 13 Then
            CboDivison.Focus()
        End If
    End Sub
    Private Sub CboDivison_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CboDivison.KeyDown
        If e.KeyValue = 13 Then
            CboPart.Focus()
        End If
    End Sub
    Private Sub CboPart_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CboPart.KeyDown
        If e.KeyValue = 13 Then
            cboTerm.Focus()
        End If
    End Sub
    Private Sub cboTerm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = 13 Then
            cboSubject.Focus()
        End If
    End Sub
    Private Sub cboSubject_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = 13 Then
            ' Skips the student combo when it is disabled and goes straight to the grade
            ' comparison radios.
            If CboStudent.Enabled = True Then
                CboStudent.Focus()
            Else
                rbnEqual.Focus()
                rbnEqual.Select()
            End If
        End If
    End Sub
    Private Sub CboStudent_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CboStudent.KeyDown
        If e.KeyValue = 13 Then
            rbnEqual.Focus()
        End If
    End Sub
    Private Sub rbnEqual_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnEqual.KeyDown
        If e.KeyValue = 13 Then
            CboGrade.Focus()
        End If
    End Sub
    Private Sub rbnGreaterE_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnGreaterE.KeyDown
        If e.KeyValue = 13 Then
            CboGrade.Focus()
        End If
    End Sub
    Private Sub rbnLesserE_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnLesserE.KeyDown
        If e.KeyValue = 13 Then
            CboGrade.Focus()
        End If
    End Sub
    Private Sub CboGrade_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CboGrade.KeyDown
        If e.KeyValue = 13 Then
            ' Goes to the grade count box only when ShowGradeOption has made it visible.
            If txtGradeNo.Visible = True Then
                txtGradeNo.Focus()
            Else
                rbnAssess.Focus()
            End If
        End If
    End Sub
    Private Sub rbnAssess_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnAssess.KeyDown
        If e.KeyValue = 13 Then
            CboAssessType.Focus()
        End If
    End Sub
    Private Sub rbnPeriAssess_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnPeriAssess.KeyDown
        If e.KeyValue = 13 Then
            CboAssessType.Focus()
        End If
    End Sub
    Private Sub rbnTerm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnTerm.KeyDown
        ' Term mode has no assessment to pick, so Enter jumps past CboAssessType to the
        ' report-type radios.
        If e.KeyValue = 13 Then
            rbnCourse.Focus()
        End If
    End Sub
    Private Sub CboAssessType_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CboAssessType.KeyDown
        If e.KeyValue = 13 Then
            rbnCourse.Focus()
        End If
    End Sub
    Private Sub rbnCourse_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnCourse.KeyDown
        If e.KeyValue = 13 Then
            ' The gender choice is visited only when its group is enabled; otherwise Enter leads
            ' to the view button.
            If GrpGender.Enabled = True Then
                rbnAll.Focus()
            Else
                btnView.Focus()
            End If
        End If
    End Sub
    Private Sub rbnDivision_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnDivision.KeyDown
        If e.KeyValue = 13 Then
            If GrpGender.Enabled = True Then
                rbnAll.Focus()
            Else
                btnView.Focus()
            End If
        End If
    End Sub
    Private Sub rbnStudent_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles rbnStudent.KeyDown
        If e.KeyValue = 13 Then
            If GrpGender.Enabled = True Then
                rbnAll.Focus()
            Else
                btnView.Focus()
            End If
        End If
    End Sub

    Private Sub cboSection_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboSection.SelectedIndexChanged
        Try
            ' Refills run only when this combo itself has focus, so changes made while another
            ' control is active, such as by fill routines, do not cascade.
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboSection" Then
                    Cursor = Cursors.WaitCursor
                    ' Every combo that depends on the section is refilled, and the old report is
                    ' hidden because it no longer matches the selection.
                    fillCourse()
                    fillDivision()
                    fillPart()
                    fillTerm()
                    fillSubject()
                    FillGrade()
                    fillStudents()
                    FillOptionCombo()
                    rvGradeCountRpt.Visible = False
                    Cursor = Cursors.Default
                End If
            End If

        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    Cursor = Cursors.WaitCursor
                    ' Same cascade as the section change minus fillCourse, with FillOptionCombo
                    ' run before fillStudents here.
                    fillDivision()
                    fillPart()
                    fillTerm()
                    fillSubject()
                    FillGrade()
                    FillOptionCombo()
                    fillStudents()
                    rvGradeCountRpt.Visible = False
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub CboPart_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles CboPart.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "CboPart" Then
                    Cursor = Cursors.WaitCursor
                    fillSubject()
                    FillGrade()
                    ' Assessment radios are re-enabled first so a part that allows them starts
                    ' from a clean state before the check below.
                    rbnAssess.Enabled = True
                    rbnPeriAssess.Enabled = True
                    FillOptionCombo()
                    ' When MainPartId differs from gcnstPart1Id and a part is chosen, only term
                    ' mode is allowed, so the two assessment radios are disabled and rbnTerm is
                    ' checked.
                    If MainPartId <> gcnstPart1Id And CboPart.SelectedValue <> -99999 Then
                        rbnAssess.Enabled = False
                        rbnPeriAssess.Enabled = False
                        rbnTerm.Checked = True
                    End If
                    ' Runs after the mode is settled so the promotion check box reflects the final
                    ' radio state.
                    SetPromotionCheck()
                    rvGradeCountRpt.Visible = False
                    Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
