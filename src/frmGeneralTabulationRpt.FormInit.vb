' Builds the tabulation report form's state: init runs initForm, refreshForm, dtSMSColAdd and
' dsColAdd in that order, and refreshForm rebuilds the grid through initGrid then refreshGrid
' before resetting the filter controls. dsColAdd creates a seven-row table of brace tokens whose
' names match the first seven dtSMS columns. Set_Parameter_Print reads the combos, radio buttons
' and checkboxes into the shared Str1–Str8, StrShow, StrTblHead, StrPromotion and Int flag fields,
' and Set_Param_General packs the labels into those slots.
Partial Public Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' dtSMSColAdd only adds columns, and dtSMS.Clear removes rows but keeps columns, so a second
    ''' call would add duplicate column names, which DataColumnCollection rejects.
    ''' </summary>
    Private Sub init()
        Call initForm()
        Call refreshForm()
        Call dtSMSColAdd()
        Call dsColAdd()
    End Sub

    Private Sub dsColAdd()
        ' Removing every table first lets this run again without duplicates; the new table is
        ' always index 0.
        ds.Tables.Clear()
        ds.Tables.Add()
        ds.Tables(0).Columns.Add("Code")
        ds.Tables(0).Columns.Add("Code1")
        Call content()
    End Sub

    Private Sub content()
        ' The loop runs 0 to 6 inclusive, one row per token below.
        For i As Integer = 0 To 6 'here 7 rows are added.
            ds.Tables(0).Rows.Add()
        Next

        ' Each token is a dtSMS column name (AdmissionNo through Evaluation) wrapped in braces.
        ds.Tables(0).Rows(0)("Code") = "{AdmissionNo}"
        ds.Tables(0).Rows(1)("Code") = "{Name}"
        ds.Tables(0).Rows(2)("Code") = "{GName}"
        ds.Tables(0).Rows(3)("Code") = "{ScoreSheet}"
        ds.Tables(0).Rows(4)("Code") = "{Division}"
        ds.Tables(0).Rows(5)("Code") = "{Term}"
        ds.Tables(0).Rows(6)("Code") = "{Evaluation}"

        ' Code1 starts as an empty string in each of the seven rows, not DBNull.
        For j As Integer = 0 To 6
            ds.Tables(0).Rows(j)("Code1") = ""
        Next
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)

    End Sub


    ''' <summary>
    ''' Columns are added without a type, so each holds String values.
    ''' </summary>
    Private Sub dtSMSColAdd()
        dtSMS.Clear()
        dtSMS.Columns.Add("AdmissionNo")
        dtSMS.Columns.Add("Name")
        dtSMS.Columns.Add("GName")
        dtSMS.Columns.Add("ScoreSheet")
        dtSMS.Columns.Add("Division")
        dtSMS.Columns.Add("Term")
        dtSMS.Columns.Add("Evaluation")
        dtSMS.Columns.Add("CourseSubjectId1")
        dtSMS.Columns.Add("InValidMobNo")
        dtSMS.Columns.Add("Mark")
        dtSMS.Columns.Add("MarkInPer")
        dtSMS.Columns.Add("GradeName")
        dtSMS.Columns.Add("MobNo")
        dtSMS.Columns.Add("Email")
        dtSMS.Columns.Add("SMS")
        dtSMS.Columns.Add("MobCount")
        dtSMS.Columns.Add("MsgLen")
        dtSMS.Columns.Add("MsgCount")
    End Sub


    ''' <summary>
    ''' initGrid clears and rebuilds the columns, so the ReadOnly flags below must be set after it,
    ''' or they would be lost.
    ''' </summary>
    Private Sub clrGrid()
        With dgvTrialMarkEntryRpt
            .Columns.Clear()
            Call initGrid()
            .Rows.Clear()
            .Rows.Add()

            .Columns(4).ReadOnly = True
            .Columns(5).ReadOnly = True
            .Columns(3).ReadOnly = True
        End With
    End Sub

    ''' <summary>
    ''' StrPromotion, StrShow and IntDiviAll are not reset here; Set_Parameter_Print clears those
    ''' itself.
    ''' </summary>
    Private Sub ClearPrintParam()
        Str1 = "" : Str2 = "" : Str3 = "" : Str4 = "" : Str5 = "" : Str6 = "" : Str7 = "" : Str8 = "" : Str9 = ""
        IntStudentwise = 0 : IntSubjectwise = 0 : IntCou_or_Div_wise = 0
        StrTblHead = ""
    End Sub

    ''' <summary>
    ''' initGrid makes the checkbox column visible and refreshGrid then hides it, so after a refresh
    ''' column 0 is hidden.
    ''' </summary>
    Private Sub refreshForm()
        Call initGrid()
        Call refreshGrid()
        Call initCombo("")
        dt.Clear()
        Call ClearPrintParam()
        ShowHeaders = False

        btnSMS.Visible = gISSMSOption
        dt.Clear()
        tbSendSms.Visible = False
        smsTabRefresh()


        chkEmail.Visible = False
        chkSelectAll.Checked = False

        rbnTop.Checked = True
        rbnAll.Checked = True
        ' rbnAssess is unchecked here and checked again after the enable calls below, so it ends
        ' checked.
        rbnAssess.Checked = False
        rbnCourse.Checked = True

        ChkStudentswise.Checked = False
        chkSubjectwise.Checked = False

        uEnableControls(True, btnSMS, cboSection, cboCourse, CboDivison, cboTerm, cboSubject, rbnAll, rbnMale, rbnFemale, rbnAssess, rbnPeriAssess, rbnTerm, CboAssessType, btnPrint, btnView, dgvTrialMarkEntryRpt, chkSelectAll)

        ' rbnCourse stays checked but disabled, so Set_Parameter_Print leaves StrShow empty until
        ' it is enabled, yet still sets IntCou_or_Div_wise to 1.
        uEnableControls(False, chkSubjectwise, ChkStudentswise, ChkPromotionBased, rbnDivision, rbnCourse)
        rbnAssess.Checked = True

        grpSearch.Visible = True
        txtStudent.Text = ""
    End Sub

    Private Sub refreshGrid()
        txtStudent.Text = ""
        ColorRow.Clear()
        With dgvTrialMarkEntryRpt
            .Rows.Clear()
            ' Adds 26 blank rows; CurrentCell exists only once rows are present, which the next
            ' line relies on.
            .Rows.Add(26)
            .CurrentCell.Selected = False
            '** Checkbox Column
            .Columns(0).Visible = False
            .Columns(4).ReadOnly = True
            .Columns(5).ReadOnly = True
            .Columns(3).ReadOnly = True
            .Columns(4).ReadOnly = True

            ' Column indexes here refer to the layout built by initGrid, with the checkbox at
            ' index 0.
            udgdColumnNotSortable(dgvTrialMarkEntryRpt, 1, 4, 5, 3)
        End With
    End Sub

    ''' <summary>
    ''' Clears dtRpt rows and the select-all box along with the grid, so old results never stay next
    ''' to a fresh empty grid.
    ''' </summary>
    Private Sub initGrid()
        ShowHeaders = False
        chkSelectAll.Checked = False
        dtRpt.Clear()

        With dgvTrialMarkEntryRpt
            .Columns.Clear()
            Dim dgCheckedColumn As New DataGridViewCheckBoxColumn
            ' Inserting the checkbox at index 0 before the headers are filled puts the header
            ' columns after it.
            .Columns.Insert(0, dgCheckedColumn)
            dgCheckedColumn.HeaderText = ""

            udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 0)
            .Columns(0).Visible = True

            With dgvTrialMarkEntryRpt
                Call uDgdfillHeader(dgvTrialMarkEntryRpt, "Sl No", "Cl No.", "Admnid", "Admn No.", "Name")
                Call uDgdSetColumnWidthAuto(dgvTrialMarkEntryRpt, 0, 7, 7, 0, 10, 10)
                udgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, 5)
                udgdColumnNotSortable(dgvTrialMarkEntryRpt, 1, 4, 3, 5)
            End With

            .ColumnHeadersDefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Bold)
            .ColumnHeadersHeight = 25
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End With

    End Sub

    Private Sub Set_Parameter_Print()
        Dim strSection As String = "", strCourse As String = "", strTerm As String = "", strSubject As String = "", strAssess As String = "", strPer As String = "", strGender As String = ""

        Str1 = "" : Str2 = "" : Str3 = "" : Str4 = "" : Str5 = "" : Str6 = "" : Str7 = "" : Str8 = "" : Str9 = "" : StrPromotion = "" : StrShow = ""
        StrTblHead = "" : IntStudentwise = 0 : IntSubjectwise = 0 : IntCou_or_Div_wise = 0 : IntDiviAll = 0

        Call ClearPrintParam()
        ' A selected value of -9999 leaves the matching label empty, so it is dropped when
        ' Set_Param_General packs the slots.
        If (cboCourse.SelectedValue = -9999L) Then
            strCourse = ""
        Else
            strCourse = "Course     : " + cboCourse.Text
        End If

        ' IntDiviAll is 1 only when the division value is -9999.
        If (CboDivison.SelectedValue = -9999L) Then
            strSection = ""
            IntDiviAll = 1
        Else
            strSection = "Division   : " + CboDivison.Text
            IntDiviAll = 0
        End If


        If (cboTerm.SelectedValue = -9999L) Then
            strTerm = ""
        Else
            strTerm = "Term       : " + cboTerm.Text
        End If

        If (cboSubject.SelectedValue = -9999L) Then
            strSubject = ""
        Else
            strSubject = "Subject   : " + cboSubject.Text
        End If

        If (rbnAssess.Checked = True) Then
            strAssess = "Assessment                           : " + CboAssessType.Text
        ElseIf (rbnPeriAssess.Checked = True) Then
            strAssess = "Periodic Assessment Group : " + CboAssessType.Text
        End If

        If (rbnMale.Checked = True) Then
            strGender = "Gender                                 : Male"
        ElseIf (rbnFemale.Checked = True) Then
            strGender = "Gender                                 : Female"
        End If


        If rbnCourse.Checked = True Or rbnDivision.Checked = True Then
            IntCou_or_Div_wise = 1
        End If

        If rbnCourse.Enabled = True And rbnCourse.Checked = True Then
            StrShow = "Course-wise"
            IntSubjectwise = 1
            StrTblHead = "Course"
        ElseIf rbnDivision.Enabled = True And rbnDivision.Checked = True Then
            StrShow = "Division-wise"
            IntSubjectwise = 1
            StrTblHead = "Division"
        End If


        ' With Course-wise shown and subject-wise on but student-wise off, StrShow becomes
        ' "Course-wise + Subject-wise" and StrTblHead "Course - Subject-wise"; with student-wise
        ' on, IntStudentwise is 1 and StrShow stays "Course-wise".
        If chkSubjectwise.Enabled = True And chkSubjectwise.Checked = True Then
            If ChkStudentswise.Enabled = True And ChkStudentswise.Checked = True Then
                IntStudentwise = 1
            Else
                StrShow = IIf(StrShow = "", "Subject-wise", StrShow + " + Subject-wise")

            End If
            IntSubjectwise = 1

            StrTblHead = StrTblHead + " - Subject-wise"
        End If

        ' Only the first checked option whose text box is filled sets strPer. For Between, From 40
        ' and To 60 gives "Percentage between 40 and 60", while To 60 alone gives " and 60".
        If rbnTop.Checked = True And txtTop.Text <> "" Then
            strPer = "Top " & txtTop.Text & " Rank "
        ElseIf rbnAverage.Checked = True And txtAverage.Text <> "" Then
            strPer = "Middle " & txtAverage.Text & " Rank "

        ElseIf rbnLast.Checked = True And txtLast.Text <> "" Then
            strPer = "Bottom " & txtLast.Text & " Rank"

        ElseIf rbnGreater.Checked = True And txtGreater.Text <> "" Then
            strPer = "Percentage >= " & txtGreater.Text

        ElseIf rbnLesser.Checked = True And txtLesser.Text <> "" Then
            strPer = "Percentage <= " & txtLesser.Text

        ElseIf rbnBetween.Checked = True And (txtBWFrom.Text <> "" Or txtBWTo.Text <> "") Then
            If txtBWFrom.Text <> "" Then
                strPer = "Percentage between " & txtBWFrom.Text
            End If
            If txtBWTo.Text <> "" Then
                strPer = strPer & " and " & txtBWTo.Text
            End If
        End If

        ' StrPromotion is left in its field and is not passed to Set_Param_General.
        If ChkPromotionBased.Checked Then
            StrPromotion = "* Analysis based on Promotion Based subjects only."
        End If

        ' A division label takes the first slot before a course label, so when both are chosen
        ' only the division appears.
        Call Set_Param_General(1, IIf(strSection <> "", strSection, IIf(strCourse <> "", strCourse, "")), strTerm, strSubject)
        Call Set_Param_General(2, strAssess, strGender, strPer, Str_Max_Rank)

    End Sub




    ''' <summary>
    ''' Each string goes into the first empty slot of its group: Str1–Str4 for section 1, Str5–Str8
    ''' otherwise. An empty string leaves its slot empty for the next value, which packs non-empty
    ''' labels to the front. For example, ("", "Term : 1", "") gives Str1 = "Term : 1". Strings
    ''' beyond the fourth free slot are dropped, and slots filled before the call are skipped.
    ''' </summary>
    Private Sub Set_Param_General(Section As Integer, ParamArray Str() As String)
        Dim strss As String
        If Section = 1 Then
            For Each strss In Str
                If Str1 = "" Then
                    Str1 = strss
                ElseIf Str2 = "" Then
                    Str2 = strss
                ElseIf Str3 = "" Then
                    Str3 = strss
                ElseIf Str4 = "" Then
                    Str4 = strss
                End If
            Next
        Else
            For Each strss In Str
                If Str5 = "" Then
                    Str5 = strss
                ElseIf Str6 = "" Then
                    Str6 = strss
                ElseIf Str7 = "" Then
                    Str7 = strss
                ElseIf Str8 = "" Then
                    Str8 = strss
                End If
            Next
        End If

    End Sub


End Class
