' Keeps this report-card form's per-user layout choices, checks the user's selections before an
' export, and gathers the report data. getFormValues reads each setting by key under the form's
' name, fills blank boxes with defaults, and enables or disables the controls that depend on other
' checkboxes. saveFormValues writes the same keys back, so a key added to one method must be added
' to the other. isValidExport checks the selections, the image files and the three groups of
' layout boxes. It reads the class teacher signature path that getClassTeacherDetails builds.
Imports Microsoft.Reporting.WinForms
Imports System.Drawing.Imaging
Imports System.IO
Imports Newtonsoft.Json
Imports Amazon.S3
Imports Amazon.S3.Util
Imports Amazon.Runtime
Partial Public Class frmCBSEExactReportCard
    Inherits Form

    ''' <summary>
    ''' Loads the saved setting behind each control, then applies defaults and enable rules, so
    ''' later lines can override what an earlier line loaded.
    ''' </summary>
    Private Sub getFormValues()
        '        Set Control Check Status According To Form Setting Saved For The User
        chkSchoolName.Checked = getFormSettings(Me.Name, "SCHOOL_NAME", conReg)
        chkRemarks.Checked = getFormSettings(Me.Name, "REMARKS", conReg)
        chkPromotionalRemarks.Checked = getFormSettings(Me.Name, "PRO_REMARKS", conReg)
        chkAddress.Checked = getFormSettings(Me.Name, "SHOW_ADDRESS", conReg)
        chkPrinciSignature.Checked = getFormSettings(Me.Name, "PRINCIPAL_SIGN", conReg)
        chkClassTeacherSignature.Checked = getFormSettings(Me.Name, "CLASS_TEACHER_SIGN", conReg)
        chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", conReg)
        ' When the stored merge value reads as Nothing, the box starts checked instead of
        ' unchecked.
        If getFormSettings(Me.Name, "MERGE_ADD", conReg) = Nothing Then
            chkMergeAddSubjects.Checked = True
        Else
            chkMergeAddSubjects.Checked = getFormSettings(Me.Name, "MERGE_ADD", conReg)
        End If
        ' This flag is read through getFormOptions with "Check" as its fallback, so only an
        ' explicit "UnCheck" clears the box. saveFormValues writes it the same way.
        If getFormOptions("CHECK_SHOW_PROMOTION_GRADE", "frmCBSEExactReportCard", "Check") = "UnCheck" Then
            chkShowPromotionGrade.Checked = False
        Else
            chkShowPromotionGrade.Checked = True
        End If
        rdbPromotionGrade.Checked = getFormSettings(Me.Name, "SHOW_PROMOTION_GRADE", conReg)
        rdbOverAllGrade.Checked = getFormSettings(Me.Name, "SHOW_OVERALL_GRADE", conReg)
        ' Keeps the three grade radios consistent. With promotion grade shown, one of the two
        ' grade radios must be on (overall grade is the fallback) and rbnOverall is forced off and
        ' locked. Otherwise both grade radios are cleared and locked, and rbnOverall is forced on.
        If chkShowPromotionGrade.Checked = True Then
            If rdbPromotionGrade.Checked = False Then
                rdbOverAllGrade.Checked = True
            End If
            rdbPromotionGrade.Enabled = True
            rdbOverAllGrade.Enabled = True
            rbnOverall.Checked = False
            rbnOverall.Enabled = False
        Else
            rdbOverAllGrade.Checked = False
            rdbPromotionGrade.Checked = False
            rdbPromotionGrade.Enabled = False
            rdbOverAllGrade.Enabled = False
            rbnOverall.Checked = True
            rbnOverall.Enabled = True
        End If
        ' Fill colour and border default to on. Only a stored value that is neither Nothing nor
        ' True leaves the box unchecked. Because Or is not short-circuit, both reads of the
        ' setting always run.
        If getFormSettings(Me.Name, "SHOW_FILL_COLOR", conReg) = Nothing Or getFormSettings(Me.Name, "SHOW_FILL_COLOR", conReg) = True Then
            chkShowFillColor.Checked = True
        Else
            chkShowFillColor.Checked = False
        End If
        If getFormSettings(Me.Name, "SHOW_BORDER", conReg) = Nothing Or getFormSettings(Me.Name, "SHOW_BORDER", conReg) = True Then
            chkShowBorder.Checked = True
        Else
            chkShowBorder.Checked = False
        End If
        chkShowGrandTotal.Checked = getFormSettings(Me.Name, "SHOW_GRANDTOTAL", conReg)
        chkShowCo_Scholastic_Subjects.Checked = getFormSettings(Me.Name, "SHOW_CO_SCHOLASTIC", conReg)
        ' The tools box is only meaningful with co-scholastic subjects. It is reloaded from
        ' SHOW_TOOLS when they are shown, and otherwise forced off and locked, which replaces the
        ' value loaded earlier.
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            chkShowTools.Checked = getFormSettings(Me.Name, "SHOW_TOOLS", conReg)
            chkShowTools.Enabled = True
        Else
            chkShowTools.Checked = False
            chkShowTools.Enabled = False
        End If
        txtLogoPlaceHolder.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", conReg)
        If String.IsNullOrWhiteSpace(txtLogoPlaceHolder.Text) Then
            ' A blank placeholder height becomes 2. A saved 0 is not blank, so it stays 0.
            txtLogoPlaceHolder.Text = 2
        End If
        chkStudentPhoto.Checked = getFormSettings(Me.Name, "STUDENT_PHOTO", conReg)
        ' Manual height and width mode is always selected on load. The photo boxes are not filled
        ' from settings here; only boxes that are still blank get the fixed defaults below.
        rdbManualHW.Checked = True
        If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
            txtPhotoTop.Text = 0.6
        End If
        If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
            txtPhotoLeft.Text = 14.5
        End If
        If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
            txtPhotoHeight.Text = 2.9
        End If
        If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
            txtPhotoWidth.Text = 2.5
        End If
        If String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
            txtPhotoHeightWidth.Text = 3
        End If
        chkCBSELogo.Checked = getFormSettings(Me.Name, "CBSE_LOGO", conReg)
        ' The CBSE logo position boxes are editable only while the CBSE logo is checked, but they
        ' are filled either way.
        If chkCBSELogo.Checked = True Then
            txtCbseLogoHeight.Enabled = True
            txtCbseLogoLeft.Enabled = True
            txtCbseLogoTop.Enabled = True
            txtCbseLogoWidth.Enabled = True
        Else
            txtCbseLogoHeight.Enabled = False
            txtCbseLogoLeft.Enabled = False
            txtCbseLogoTop.Enabled = False
            txtCbseLogoWidth.Enabled = False
        End If
        txtCbseLogoTop.Text = getFormSettings(Me.Name, "CBSE_LOGO_TOP", conReg)
        txtCbseLogoLeft.Text = getFormSettings(Me.Name, "CBSE_LOGO_LEFT", conReg)
        txtCbseLogoHeight.Text = getFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", conReg)
        txtCbseLogoWidth.Text = getFormSettings(Me.Name, "CBSE_LOGO_WIDTH", conReg)
        If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then
            txtCbseLogoTop.Text = 0
        End If
        If String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then
            txtCbseLogoLeft.Text = 0
        End If
        If String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then
            txtCbseLogoHeight.Text = 2
        End If
        If String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then
            txtCbseLogoWidth.Text = 2.2
        End If
        chkLogo.Checked = getFormSettings(Me.Name, "SCHOOL_LOGO", conReg)
        If chkLogo.Checked = True Then
            txtLogoHeight.Enabled = True
            txtLogoWidth.Enabled = True
            txtLogoLeft.Enabled = True
            txtLogoTop.Enabled = True
        Else
            txtLogoHeight.Enabled = False
            txtLogoWidth.Enabled = False
            txtLogoLeft.Enabled = False
            txtLogoTop.Enabled = False
        End If
        ' Settings keys and boxes cross here: LOGO_TOP goes into txtLogoLeft and LOGO_LEFT into
        ' txtLogoTop. saveFormValues writes them back with the same crossing, so each box gets
        ' back the value it held when saved.
        txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT", conReg)
        txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH", conReg)
        txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_TOP", conReg)
        txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_LEFT", conReg)
        ' The school logo defaults depend on whether the CBSE logo is shown. With it, left is 2.1
        ' and width 14.1, and 2.1 + 14.1 = 16.2, the width used when no CBSE logo is shown.
        If chkCBSELogo.Checked = True Then
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2.1
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 14.1
            End If
        Else
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 16.2
            End If
        End If
        txtReportCardName1.Text = getFormSettings(Me.Name, "REPORT_NAME1", conReg)
        ' An empty report name is replaced by the session heading built from gAcademicYearDesc.
        If txtReportCardName1.Text = "" Then
            txtReportCardName1.Text = "Academic Session : -" + gAcademicYearDesc
        End If

        ' Reading into an Integer turns a missing or zero setting into 0, which compares equal to
        ' Nothing. So a stored 0 shows as 100, while a stored 75 shows as 75.
        Dim rVal As Integer = getFormSettings(Me.Name, "TRACKBAR_VAL", conReg)
        If rVal = Nothing Then
            trackBar.Value = 100
        Else
            trackBar.Value = rVal
        End If

        ' SHOW_PART_2_3 holds "AVG", "BEST" or "ALL". Only the first two check a box; "ALL" or
        ' anything else clears both.
        Dim partVal As String = getFormSettings(Me.Name, "SHOW_PART_2_3", conReg)
        If partVal = "AVG" Then
            chkAvg.Checked = True
        ElseIf partVal = "BEST" Then
            chkBest.Checked = True
        Else
            chkAvg.Checked = False
            chkBest.Checked = False
        End If

        '        Set Control Check Status According To Form Setting Saved For The User
        chkAvoidGradeAddSubject.Checked = getFormSettings(Me.Name, "AVOIDGRADE_ADD", conReg)

        chkShowGradeDescription.Checked = getFormSettings(Me.Name, "SHOW_GRADE_DESCRIPTION", conReg)

    End Sub

    ''' <summary>
    ''' Writes every control back under the keys getFormValues reads, plus a few photo keys that
    ''' only this method uses.
    ''' </summary>
    Private Sub saveFormValues()
        SaveFormSettings(Me.Name, "SHOW_CO_SCHOLASTIC", chkShowCo_Scholastic_Subjects.Checked, conReg)
        SaveFormSettings(Me.Name, "SCHOOL_NAME", chkSchoolName.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_ADDRESS", chkAddress.Checked, conReg)
        SaveFormSettings(Me.Name, "REMARKS", chkRemarks.Checked, conReg)
        SaveFormSettings(Me.Name, "PRO_REMARKS", chkPromotionalRemarks.Checked, conReg)
        SaveFormSettings(Me.Name, "MERGE_ADD", chkMergeAddSubjects.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_GRANDTOTAL", chkShowGrandTotal.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_FILL_COLOR", chkShowFillColor.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_BORDER", chkShowBorder.Checked, conReg)
        ' An empty placeholder is stored as 0. On the next load that 0 is not blank, so the
        ' default of 2 is not applied.
        If txtLogoPlaceHolder.Text = "" Then
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", 0, conReg)
        Else
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", txtLogoPlaceHolder.Text, conReg)
        End If
        SaveFormSettings(Me.Name, "PRINCIPAL_SIGN", chkPrinciSignature.Checked, conReg)
        SaveFormSettings(Me.Name, "CLASS_TEACHER_SIGN", chkClassTeacherSignature.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_TOOLS", chkShowTools.Checked, conReg)


        ' The promotion-grade flag goes through setFormOptions as "Check" or "UnCheck", matching
        ' the getFormOptions read with its "Check" fallback.
        If chkShowPromotionGrade.Checked = True Then
            setFormOptions("CHECK_SHOW_PROMOTION_GRADE", "Check", "frmCBSEExactReportCard")
        Else
            setFormOptions("CHECK_SHOW_PROMOTION_GRADE", "UnCheck", "frmCBSEExactReportCard")
        End If

        '        Saving the currently selected One User's Form Setting for the form with Initial Form Name as Key and User Name as Column
        SaveFormSettings(Me.Name, "SHOW_PROMOTION_GRADE", rdbPromotionGrade.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_OVERALL_GRADE", rdbOverAllGrade.Checked, conReg)

        SaveFormSettings(Me.Name, "CBSE_LOGO", chkCBSELogo.Checked, conReg)
        SaveFormSettings(Me.Name, "CBSE_LOGO_TOP", txtCbseLogoTop.Text, conReg)
        SaveFormSettings(Me.Name, "CBSE_LOGO_LEFT", txtCbseLogoLeft.Text, conReg)
        SaveFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", txtCbseLogoHeight.Text, conReg)
        SaveFormSettings(Me.Name, "CBSE_LOGO_WIDTH", txtCbseLogoWidth.Text, conReg)
        SaveFormSettings(Me.Name, "STUDENT_PHOTO", chkStudentPhoto.Checked, conReg)
        SaveFormSettings(Me.Name, "MANUAL_H_W", rdbManualHW.Checked, conReg)
        SaveFormSettings(Me.Name, "AS_PER_PROPORTION", rdbAsPerProportion.Checked, conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT", txtPhotoHeight.Text, conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH", txtPhotoWidth.Text, conReg)
        SaveFormSettings(Me.Name, "PROPOTION_HEIGHT", rdbStudentPhotoHeight.Checked, conReg)
        SaveFormSettings(Me.Name, "PROPOTION_WIDTH", rdbStudentPhotoWidth.Checked, conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_WIDTH", txtPhotoHeightWidth.Text, conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_TOP", txtPhotoTop.Text, conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT", txtPhotoLeft.Text, conReg)
        SaveFormSettings(Me.Name, "SCHOOL_LOGO", chkLogo.Checked, conReg)
        SaveFormSettings(Me.Name, "LOGO_HEIGHT", txtLogoHeight.Text, conReg)
        SaveFormSettings(Me.Name, "LOGO_WIDTH", txtLogoWidth.Text, conReg)
        ' These two lines keep the crossed key-to-box pairing used when loading, so the values
        ' survive a save and reload.
        SaveFormSettings(Me.Name, "LOGO_TOP", txtLogoLeft.Text, conReg)
        SaveFormSettings(Me.Name, "LOGO_LEFT", txtLogoTop.Text, conReg)
        SaveFormSettings(Me.Name, "REPORT_NAME1", txtReportCardName1.Text, conReg)
        SaveFormSettings(Me.Name, "TRACKBAR_VAL", trackBar.Value, conReg)

        ' The three writes run in order. If both boxes are checked, "BEST" is written after "AVG"
        ' and is the value kept; if neither is checked, "ALL" is stored.
        If chkAvg.Checked = True Then
            SaveFormSettings(Me.Name, "SHOW_PART_2_3", "AVG", conReg)
        End If
        If chkBest.Checked = True Then
            SaveFormSettings(Me.Name, "SHOW_PART_2_3", "BEST", conReg)
        End If
        If chkAvg.Checked = False And chkBest.Checked = False Then
            SaveFormSettings(Me.Name, "SHOW_PART_2_3", "ALL", conReg)
        End If

        '        Saving the currently selected One User's Form Setting for the form with Initial Form Name as Key and User Name as Column
        SaveFormSettings(Me.Name, "AVOIDGRADE_ADD", chkAvoidGradeAddSubject.Checked, conReg)


        SaveFormSettings(Me.Name, "SHOW_GRADE_DESCRIPTION", chkShowGradeDescription.Checked, conReg)
    End Sub


    ''' <summary>
    ''' Builds the class teacher's signature file path for the selected division from the
    ''' ClassTeacher column of the first matching Divisions row.
    ''' </summary>
    Private Sub getClassTeacherDetails()
        ' The path is cleared first, so a division with no matching row leaves it empty. In that
        ' case the File.Exists check in isValidExport fails whenever the class teacher signature
        ' box is checked.
        classTeacherSignaturePath = ""

        strQry = "SELECT Divisions.DivisionID, Divisions.ClassTeacher FROM Divisions where DivisionId=" & cboDivision.SelectedValue
        dtClassTeacher = getDataTable(strQry, conSchool)
        If dtClassTeacher.Rows.Count > 0 Then

            classTeacherSignaturePath = gDataPath & "linkedFiles/Staff/Signature/" & dtClassTeacher.Rows(0).Item("ClassTeacher")

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when every check passes. Checks run in order and stop at the first
    ''' failure, which shows a message and, for combo boxes and layout boxes, moves focus to the
    ''' control to fix.
    ''' </summary>
    Private Function isValidExport() As Boolean
        ' A SelectedValue of -99999 is treated as no selection, as the messages show.
        If cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboDivision.SelectedValue = -99999 Then
            uMsgE("Select Division")
            cboDivision.Focus()
            Return False
        ElseIf confirmCourse9Or10 And cboTerm.SelectedValue = -99999 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        ElseIf strSelStudCont = Nothing Then
            uMsgE("Select Student")
            btnSelStudents.Focus()
            Return False

        ElseIf chkCBSELogo.Checked And Not System.IO.File.Exists(CbscLogoPath) Then
            uMsgE("CBSE Logo not set")
            Return False
        ElseIf chkLogo.Checked And Not System.IO.File.Exists(schoolLogoPath) Then
            uMsgE("School Logo not set")
            Return False
        ElseIf chkPrinciSignature.Checked And Not System.IO.File.Exists(signaturePath) Then
            uMsgE("Principal Signature not set")
            Return False
        ElseIf chkClassTeacherSignature.Checked And Not System.IO.File.Exists(classTeacherSignaturePath) Then
            uMsgE("Class Teacher Signature Not Set")
            Return False
        ElseIf CBSELogoNotValid() Then
            Return False
        ElseIf schoolLogoNotValid() Then
            Return False
        ElseIf studentPhotoNotValid() Then
            Return False
        ElseIf Not setPromotionSetting() Then
            uMsgE("Course Promotion Settings not done")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True on the first blank CBSE logo box, in the order top, left, height, width, after
    ''' showing a message and focusing it. Returns False when the CBSE logo is off or all four boxes
    ''' have text. Only blanks are caught; the text is not parsed as a number.
    ''' </summary>
    Private Function CBSELogoNotValid() As Boolean
        If chkCBSELogo.Checked = True Then

            If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then
                uMsgE("Enter CBSE Logo Top")
                txtCbseLogoTop.Focus()
                Return True
            End If
            If String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then
                uMsgE("Enter CBSE Logo Left")
                txtCbseLogoLeft.Focus()
                Return True
            End If
            If String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then
                uMsgE("Enter CBSE Logo Height")
                txtCbseLogoHeight.Focus()
                Return True
            End If
            If String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then
                uMsgE("Enter CBSE Logo Width")
                txtCbseLogoWidth.Focus()
                Return True
            End If
        Else
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same pattern for the school logo, checking height, width, left and top in that order.
    ''' Returns False when the logo is off.
    ''' </summary>
    Private Function schoolLogoNotValid() As Boolean
        If chkLogo.Checked = True Then
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                uMsgE("Enter School Logo Height")
                txtLogoHeight.Focus()
                Return True
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                uMsgE("Enter School Logo Width")
                txtLogoWidth.Focus()
                Return True
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                uMsgE("Enter School Logo Left")
                txtLogoLeft.Focus()
                Return True
            End If
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                uMsgE("Enter School Logo Top")
                txtLogoTop.Focus()
                Return True
            End If
        Else
            Return False
        End If
        Return False
    End Function


    ''' <summary>
    ''' The boxes required depend on the photo mode. Top and left are always required when the photo
    ''' is on. Manual mode also needs height and width. Proportion mode needs only the single
    ''' txtPhotoHeightWidth box, and its message says Height or Width according to which radio is
    ''' chosen.
    ''' </summary>
    Private Function studentPhotoNotValid() As Boolean
        If chkStudentPhoto.Checked = True Then
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                uMsgE("Enter Student Photo Top")
                txtPhotoTop.Focus()
                Return True
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                uMsgE("Enter Student Photo Left")
                txtPhotoLeft.Focus()
                Return True
            End If
            If rdbManualHW.Checked = True And String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeight.Focus()
                Return True
            End If
            If rdbManualHW.Checked = True And String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                uMsgE("Enter Student Photo Width")
                txtPhotoWidth.Focus()
                Return True
            End If
            ' If proportion mode is on with neither height nor width radio chosen, no size box is
            ' required.
            If rdbAsPerProportion.Checked = True And rdbStudentPhotoHeight.Checked = True And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeightWidth.Focus()
                Return True
            End If
            If rdbAsPerProportion.Checked = True And rdbStudentPhotoWidth.Checked = True And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                uMsgE("Enter Student Photo Width")
                txtPhotoHeightWidth.Focus()
                Return True
            End If

        Else
            Return False
        End If
        Return False

    End Function


    ''' <summary>
    ''' Runs the data loaders in this fixed order: term-one subjects and assessments first, then
    ''' student, option subject, mark, grade, remark, course name and attendance loaders, each
    ''' called once.
    ''' </summary>
    Private Sub getData()
        getSubjectsTerm1()
        getInternalTerminalAssessmentsTerm1()
        getStudentDetails()
        getStudOptionSubject()
        getStudMarkDetails()

        getGradeTypeCholasticTerm1()
        getGradeType_Co_scholasticTerm1()
        getRemarks()
        getConfirmCourseName()
        getStudentAttendance()
    End Sub

End Class
