' Fills the grade combo from the chosen course and part, opens a student picker filtered by the
' section, course, division and gender selections, and sets the promotion-based check box from the
' assessment mode. The combos' selected values are the shared state: a value of -99999 forces a
' filter that matches no rows, while -9999 usually drops that filter. FillGrade must run after the
' course and part combos hold their values, because it reads both.
Imports Microsoft.Reporting.WinForms
Imports eSSOnline
Imports System.Data.OleDb
Partial Public Class FrmGradeCountRpt
    Inherits System.Windows.Forms.Form

#Region "FillCombo"

    ''' <summary>
    ''' Any missing course, or any missing or sentinel part, turns the WHERE into "1 = 2", so the
    ''' grade list loads empty. A course of -9999 is not caught here and goes into the query as a
    ''' course id.
    ''' </summary>
    Private Sub FillGrade()
        Dim Str As String = "1=1"
        Dim OrderStr As String = "1"
        ' DataSource is cleared first because a ComboBox's Items cannot be changed while it is
        ' data-bound.
        CboGrade.DataSource() = Nothing
        CboGrade.Items.Clear()
        If cboCourse.SelectedValue = Nothing Then
            Str = " 1 = 2 "
        ElseIf cboCourse.SelectedValue = -99999L Then
            Str = " 1 = 2 "
        ElseIf CboPart.SelectedValue = Nothing Then
            Str = " 1 = 2 "
        ElseIf CboPart.SelectedValue = -99999L Then
            Str = " 1 = 2 "
        ElseIf CboPart.SelectedValue = -9999L Then
            Str = " 1 = 2 "
        Else
            ' For example, part 4 and course 7 give "1=1 And USACoursePart.CoursePartId = 4 And
            ' USACoursePart.CourseId=7", with grades ordered by GradeId.
            Str = Str & " And USACoursePart.CoursePartId = " & CboPart.SelectedValue & " And USACoursePart.CourseId=" & cboCourse.SelectedValue
            OrderStr = " USAGradeMaster.GradeId"
        End If

        ucboFillBySort("USAGradeMaster.GradeId", "USAGradeMaster.GradeName", "(USAGradeTypeMaster INNER JOIN USAGradeMaster On USAGradeTypeMaster.GradeTypeId = USAGradeMaster.GradeTypeId) INNER JOIN USACoursePart On USAGradeTypeMaster.GradeTypeId = USACoursePart.GradeTypeId
            WHERE " & Str, CboGrade, conSchool, True, False, False, False, False, "2", "Asc", OrderStr, Nothing)
        ' Each refill hides the grade-number controls and clears the typed number.
        BtnGradeno.Visible = False
        txtGradeNo.Visible = False

        txtGradeNo.Text = ""
    End Sub
#End Region

#Region "loadStudents"
    ''' <summary>
    ''' Builds the picker's filter before it is shown modally. For example, section 3, course -9999,
    ''' division 5 and Male give "1=1 And Courses.SectionId=3 And Students.DivisionID=5 And
    ''' Students.Gender ='M'".
    ''' </summary>
    Private Sub showStudents()
        With frmSelect
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Students INNER JOIN Courses ON Courses.CourseId = Students.CourseId"
            .currOrderBy = "ClassNo, Name"
            .IsExtendedSearch = True
            ' Places the dialog at a fixed offset from the report viewer's position on the form.
            .currLeft = Me.Location.X + Me.rvGradeCountRpt.Location.X + 12
            .currTop = Me.Location.Y + Me.rvGradeCountRpt.Location.Y + 80
            .currConn = conSchool
            .currWhere = "1=1"
            If cboSection.SelectedValue <> -99999L Then
                .currWhere = .currWhere & " And Courses.SectionId=" & cboSection.SelectedValue
            End If
            If cboCourse.SelectedValue = -99999L Then
                .currWhere = .currWhere & " And 1=2"
            ElseIf cboCourse.SelectedValue <> -9999L Then
                .currWhere = .currWhere & " And Students.CourseID=" & cboCourse.SelectedValue
            End If
            If CboDivison.SelectedValue = -99999L Then
                .currWhere = .currWhere & " And 1=2"
            ElseIf CboDivison.SelectedValue <> -9999L Then
                .currWhere = .currWhere & " And Students.DivisionID=" & CboDivison.SelectedValue
            End If

            If rbnMale.Checked = True Then
                .currWhere = .currWhere & " And Students.Gender ='M'"
            ElseIf rbnFemale.Checked = True Then
                .currWhere = .currWhere & " And Students.Gender ='F'"
            End If

            .currFormHW(275, 600)
            .currCapName1 = "Name"
            .currCapName2 = "Admission No."
            .currCapName3 = "Class No."
            .currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Only a single id, one with no comma, hides the report, resets gender to All and selects that
    ''' student. The gender group stays disabled until the next call. A comma-separated list leaves
    ''' the group enabled.
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)
        Dim cmdTmp As New OleDbCommand

        GrpGender.Enabled = True
        If Split(studId, ",").Length = 1 Then
            rvGradeCountRpt.Visible = False
            rbnAll.Checked = True
            CboStudent.SelectedValue = studId
            GrpGender.Enabled = False
        End If
    End Sub

#End Region

#Region "Set Check Status Of Promotion Based Check Box Based On Assess Selection Radio Button"
    Private Sub SetPromotionCheck()
        ' Only part 1 allows the promotion-based option; any other part disables and unchecks it.
        If MainPartId <> gcnstPart1Id Then
            ChkPromotionBased.Enabled = False
            ChkPromotionBased.Checked = False
            Exit Sub
        End If
        If rbnAssess.Checked Then
            ChkPromotionBased.Enabled = True
            ChkPromotionBased.Checked = True
            ' Under assessment mode, choosing a specific subject (anything but -9999) turns the
            ' option off.
            If Not cboSubject.SelectedValue Is Nothing Then
                If cboSubject.SelectedValue <> -9999L Then
                    ChkPromotionBased.Enabled = False
                    ChkPromotionBased.Checked = False
                End If
            End If
        ElseIf rbnPeriAssess.Checked Then
            ChkPromotionBased.Enabled = False
            If Not CboAssessType.SelectedValue Is Nothing Then
                If CboAssessType.SelectedValue <> -99999L Then
                    Dim strTab As String = "USAPeriodicAssessment"
                    Dim strRetCol As String = "PromotionBased"
                    Dim strCond As String = "PeriodicAssessmentId = " & CboAssessType.SelectedValue
                    Dim strRetVal As String

                    strRetVal = getValue(strTab, strRetCol, strCond, Nothing, Nothing)
                    ' The PromotionBased column sets the box; any value other than "Y" or "N"
                    ' leaves its previous state.
                    If strRetVal = "Y" Then
                        ChkPromotionBased.Checked = True
                    ElseIf strRetVal = "N" Then
                        ChkPromotionBased.Checked = False
                    End If
                End If

            End If
        ElseIf rbnTerm.Checked Then
            ' Term mode always counts as promotion-based and cannot be changed by the user.
            ChkPromotionBased.Enabled = False
            ChkPromotionBased.Checked = True
        End If
    End Sub
#End Region

End Class
