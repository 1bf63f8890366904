' Saves the final report card form's display options, checks the user's choices before an export,
' and loads the data the report needs. saveFormValues writes each control's state through
' SaveFormSettings under a key, scoped by the form's Name. isValidExport runs a fixed chain of
' checks and stops at the first failure, showing a message and usually focusing the offending
' control; it hands layout checks to the NotValid helpers, which return True on failure. getData
' calls the loading routines in a set order, and results pass between methods through form-level
' fields such as strQry, cmd, dtAssessments, internalFullName, currentClass and promotedClass.
Imports System.IO
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb

Partial Public Class frmFinalReportCardWelbetra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call stores one option under a fixed key, with the form Name as scope, so options
    ''' reload per form. Check boxes and radio buttons are stored as their Checked booleans. Text
    ''' boxes are stored as raw Text, so an empty box is saved as empty text, except for the logo
    ''' placeholder below.
    ''' </summary>
    Private Sub saveFormValues()
        SaveFormSettings(Name, "SHOW_CO_SCHOLASTIC", chkShowCo_Scholastic_Subjects.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SCHOOL_NAME", chkSchoolName.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_ADDRESS", chkAddress.Checked, conReg, Nothing)
        SaveFormSettings(Name, "REMARKS", chkRemarks.Checked, conReg, Nothing)
        SaveFormSettings(Name, "REMARKS_HEIGHT", txtRemarksHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "PRO_REMARKS", chkPromotionalRemarks.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_GRANDTOTAL", chkShowGrandTotal.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_GRADE_ONLY", chkGradeOnly.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_MARK_ONLY", chkShowMarkOnly.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_FILL_COLOR", chkShowFillColor.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_BORDER", chkShowBorder.Checked, conReg, Nothing)
        ' An empty logo placeholder height is stored as 0 instead of empty text, so this key
        ' always holds a number when the box is blank.
        If txtLogoPlaceHolder.Text = "" Then
            SaveFormSettings(Name, "LOGO_HEIGHT_PLACEHOLDER", 0, conReg, Nothing)
        Else
            SaveFormSettings(Name, "LOGO_HEIGHT_PLACEHOLDER", txtLogoPlaceHolder.Text, conReg, Nothing)
        End If
        SaveFormSettings(Name, "PRINCIPAL_SIGN", chkPrinciSignature.Checked, conReg, Nothing)
        SaveFormSettings(Name, "CLASS_TEACHER_SIGN", chkClassTeacherSignature.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_TOOLS", chkShowTools.Checked, conReg, Nothing)
        SaveFormSettings(Name, "CBSE_LOGO", chkCBSELogo.Checked, conReg, Nothing)
        SaveFormSettings(Name, "CBSE_LOGO_TOP", txtCbseLogoTop.Text, conReg, Nothing)
        SaveFormSettings(Name, "CBSE_LOGO_LEFT", txtCbseLogoLeft.Text, conReg, Nothing)
        SaveFormSettings(Name, "CBSE_LOGO_HEIGHT", txtCbseLogoHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "CBSE_LOGO_WIDTH", txtCbseLogoWidth.Text, conReg, Nothing)
        SaveFormSettings(Name, "STUDENT_PHOTO", chkStudentPhoto.Checked, conReg, Nothing)
        SaveFormSettings(Name, "MANUAL_H_W", rdbManualHW.Checked, conReg, Nothing)
        SaveFormSettings(Name, "AS_PER_PROPORTION", rdbAsPerProportion.Checked, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_HEIGHT", txtPhotoHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_WIDTH", txtPhotoWidth.Text, conReg, Nothing)
        SaveFormSettings(Name, "PROPOTION_HEIGHT", rdbStudentPhotoHeight.Checked, conReg, Nothing)
        SaveFormSettings(Name, "PROPOTION_WIDTH", rdbStudentPhotoWidth.Checked, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_HEIGHT_WIDTH", txtPhotoHeightWidth.Text, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_TOP", txtPhotoTop.Text, conReg, Nothing)
        SaveFormSettings(Name, "STUD_PHOTO_LEFT", txtPhotoLeft.Text, conReg, Nothing)
        SaveFormSettings(Name, "SCHOOL_LOGO", chkLogo.Checked, conReg, Nothing)
        SaveFormSettings(Name, "LOGO_HEIGHT", txtLogoHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "LOGO_WIDTH", txtLogoWidth.Text, conReg, Nothing)
        SaveFormSettings(Name, "LOGO_TOP", txtLogoLeft.Text, conReg, Nothing)
        SaveFormSettings(Name, "LOGO_LEFT", txtLogoTop.Text, conReg, Nothing)
        SaveFormSettings(Name, "GRPAH", chkGraph.Checked, conReg, Nothing)
        SaveFormSettings(Name, "GRAPH_PATTERN", rdbPattern.Checked, conReg, Nothing)
        SaveFormSettings(Name, "GRAPH_COLOR", rdbColor.Checked, conReg, Nothing)
        SaveFormSettings(Name, "GRAPH_HEIGHT", txtGraphHeight.Text, conReg, Nothing)
        SaveFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT", txtGraphHeightPholder.Text, conReg, Nothing)
        SaveFormSettings(Name, "REPORT_NAME", txtReportName.Text, conReg, Nothing)
        ' The trackbar is stored as its integer Value, not as text.
        SaveFormSettings(Name, "TRACKBAR_VAL", trackBar.Value, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_RANK", chkShowRank.Checked, conReg, Nothing)
        SaveFormSettings(Name, "SHOW_PERCENTILE_RANK", chkShowPercentileRank.Checked, conReg, Nothing)
        ' Only two codes are written: C when course-wise rank is selected, and D for every other
        ' state of the radio group.
        If rdbCourseWiseRank.Checked Then
            SaveFormSettings(Name, "RANK_TYPE", "C", conReg, Nothing)
        Else
            SaveFormSettings(Name, "RANK_TYPE", "D", conReg, Nothing)
        End If
        ' SINGLE_PAGE and DOUBLE_PAGE are saved as separate booleans, each True only when its own
        ' radio button is checked.
        If rdbSinglePage.Checked Then
            SaveFormSettings(Name, "SINGLE_PAGE", True, conReg, Nothing)
        Else
            SaveFormSettings(Name, "SINGLE_PAGE", False, conReg, Nothing)
        End If
        If rdbDoublePage.Checked Then
            SaveFormSettings(Name, "DOUBLE_PAGE", True, conReg, Nothing)
        Else
            SaveFormSettings(Name, "DOUBLE_PAGE", False, conReg, Nothing)
        End If
        ' PRINT_PAGE is written only for a selected value of 1, 2 or 3; for any other value no
        ' PRINT_PAGE call is made.
        If cboPrint.SelectedValue = 1 Then
            SaveFormSettings(Name, "PRINT_PAGE", 1, conReg, Nothing)
        ElseIf cboPrint.SelectedValue = 2 Then
            SaveFormSettings(Name, "PRINT_PAGE", 2, conReg, Nothing)
        ElseIf cboPrint.SelectedValue = 3 Then
            SaveFormSettings(Name, "PRINT_PAGE", 3, conReg, Nothing)
        End If
        ' The three checks write the same key. If both boxes are ticked, AVG is written first and
        ' BEST second. ALL is written only when neither box is ticked.
        If chkAvg.Checked Then
            SaveFormSettings(Name, "SHOW_PART_2_3", "AVG", conReg, Nothing)
        End If
        If chkBest.Checked Then
            SaveFormSettings(Name, "SHOW_PART_2_3", "BEST", conReg, Nothing)
        End If
        If chkAvg.Checked = False And chkBest.Checked = False Then
            SaveFormSettings(Name, "SHOW_PART_2_3", "ALL", conReg, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The order of checks sets which message the user sees first. Combo boxes use -99999L to mean
    ''' no selection. Each failure shows uMsgE and returns False at once, so later checks and their
    ''' queries do not run.
    ''' </summary>
    Private Function isValidExport() As Boolean
        If cboCourse.SelectedValue = -99999L Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        End If
        If cboDivision.SelectedValue = -99999L Then
            uMsgE("Select Division")
            cboDivision.Focus()
            Return False
        End If
        ' A term is required only when both confirmCourse9Or10 and showSingleTermFor9And10 are
        ' set. For other courses the term combo is not checked here.
        If confirmCourse9Or10 And showSingleTermFor9And10 And cboTerm.SelectedValue = -99999L Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        End If
        ' In Visual Basic, comparing a String to Nothing with = is also True for an empty string,
        ' so a blank strSelStudCont fails here too.
        If strSelStudCont = Nothing Then
            uMsgE("Select Student")
            btnSelStudents.Focus()
            Return False
        End If
        ' Each image is checked on disk before any layout numbers are checked. A path left empty,
        ' as getClassTeacherDetails does when no division row is found, fails File.Exists and
        ' stops the export.
        If chkCBSELogo.Checked = True And Not File.Exists(CbscLogoPath) Then
            uMsgE("CBSE Logo not set")
            Return False
        End If
        If chkLogo.Checked = True And Not File.Exists(schoolLogoPath) Then
            uMsgE("School Logo not set")
            Return False
        End If
        If chkPrinciSignature.Checked = True And Not File.Exists(signaturePath) Then
            uMsgE("Principal Signature not set")
            Return False
        End If
        If chkClassTeacherSignature.Checked = True And Not File.Exists(classTeacherSignaturePath) Then
            uMsgE("Class Teacher Signature not set")
            Return False
        End If
        ' Each helper returns True when a required field is blank and has already shown the
        ' message, so this method only has to return False.
        If CBSELogoNotValid() Then Return False
        If schoolLogoNotValid() Then Return False
        If studentPhotoNotValid() Then Return False
        If graphNotValid() Then Return False
        ' In single-page mode the graph and the co-scholastic tools cannot both be chosen.
        ' Double-page mode allows both.
        If rdbSinglePage.Checked = True And chkShowTools.Checked = True And chkGraph.Checked = True Then
            uMsgE("Select Either 'Graph' or 'Show Tools in Co-Scholastic' Option")
            chkShowTools.Focus()
            Return False
        End If
        ' This is the only check that depends on setPromotionSetting; a False result from it
        ' blocks the export.
        If Not setPromotionSetting() Then
            uMsgE("Course Promotion Settings not done")
            Return False
        End If
        ' Visual Basic And does not short-circuit, so isRankGenerationDone runs its query even
        ' when neither rank box is ticked. Only the combined result decides the outcome.
        If Not isRankGenerationDone() And (chkShowRank.Checked Or chkShowPercentileRank.Checked) Then
            uMsgE("Rank Generation not done")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fields are checked in the order top, left, height, width, and only the first blank one is
    ''' reported. Whitespace-only text counts as blank. The text is not parsed, so a non-numeric
    ''' value passes. An unchecked CBSE logo box always passes.
    ''' </summary>
    Private Function CBSELogoNotValid() As Boolean
        If chkCBSELogo.Checked Then
            If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then
                uMsgE("Enter CBSE Logo Top")
                txtCbseLogoTop.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then
                uMsgE("Enter CBSE Logo Left")
                txtCbseLogoLeft.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then
                uMsgE("Enter CBSE Logo Height")
                txtCbseLogoHeight.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then
                uMsgE("Enter CBSE Logo Width")
                txtCbseLogoWidth.Focus()
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For the school logo the order is height, width, left, top. Only blank or whitespace-only
    ''' text fails, and an unchecked logo box passes.
    ''' </summary>
    Private Function schoolLogoNotValid() As Boolean
        If chkLogo.Checked Then
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                uMsgE("Enter School Logo Height")
                txtLogoHeight.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                uMsgE("Enter School Logo Width")
                txtLogoWidth.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                uMsgE("Enter School Logo Left")
                txtLogoLeft.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                uMsgE("Enter School Logo Top")
                txtLogoTop.Focus()
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only the graph height is required. The graph placeholder height that saveFormValues stores
    ''' is not checked here.
    ''' </summary>
    Private Function graphNotValid() As Boolean
        If chkGraph.Checked Then
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                uMsgE("Enter Graph Height")
                txtGraphHeight.Focus()
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Top and left are required whenever the photo is shown. Manual mode also needs both height
    ''' and width. Proportional mode uses the single txtPhotoHeightWidth box, and the message names
    ''' height or width according to which dimension radio button is checked. If proportional mode
    ''' has neither dimension selected, the photo passes after top and left.
    ''' </summary>
    Private Function studentPhotoNotValid() As Boolean
        If chkStudentPhoto.Checked Then
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                uMsgE("Enter Student Photo Top")
                txtPhotoTop.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                uMsgE("Enter Student Photo Left")
                txtPhotoLeft.Focus()
                Return True
            ElseIf rdbManualHW.Checked And String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeight.Focus()
                Return True
            ElseIf rdbManualHW.Checked And String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                uMsgE("Enter Student Photo Width")
                txtPhotoWidth.Focus()
                Return True
            ElseIf rdbAsPerProportion.Checked And rdbStudentPhotoHeight.Checked And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeightWidth.Focus()
                Return True
            ElseIf rdbAsPerProportion.Checked And rdbStudentPhotoWidth.Checked And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                uMsgE("Enter Student Photo Width")
                txtPhotoHeightWidth.Focus()
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs a row-existence query on conSchool. ExecuteScalar returns Nothing when no row matches,
    ''' so any USATermRankList row for the selected course counts as done, whatever its term. The
    ''' query overwrites the shared strQry and cmd fields.
    ''' </summary>
    Private Function isRankGenerationDone() As Boolean
        strQry = "Select 1 from USATermRankList where CourseId=?"
        cmd = New OleDbCommand(strQry, conSchool)
        cmd.Parameters.AddWithValue("@CourseId", cboCourse.SelectedValue)
        If cmd.ExecuteScalar IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' FillDTDataTerm1 and fillDtDataTerm2 run only after all the subject, student, mark, grade,
    ''' remark, graph, rank, internal-name and attendance loads above them. getConfirmCourseName
    ''' runs last and sets currentClass and promotedClass.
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
        getGraphValuesTerm1()
        getGraphValuesTerm2()
        getRankTerm1()
        getRankTerm2()
        getSubjectsAndAssessments()
        getInternalFullName()
        getStudentAttendance()
        FillDTDataTerm1()
        fillDtDataTerm2()
        getFinalSettingDetailsTerm1()
        getFinalSettingDetailsTerm2()
        getConfirmCourseName()
    End Sub

    Private Sub getClassTeacherDetails()
        ' The path is cleared first, so a division with no row does not keep the previous
        ' teacher's path.
        classTeacherSignaturePath = ""
        ' The selected division id is joined straight into the SQL text rather than passed as a
        ' parameter as in isRankGenerationDone.
        strQry = "SELECT Divisions.DivisionID, Divisions.ClassTeacher FROM Divisions where DivisionId=" & cboDivision.SelectedValue
        dtClassTeacher = getDataTable(strQry, conSchool, Nothing)
        If dtClassTeacher.Rows.Count > 0 Then
            ' The ClassTeacher column value is used as the file name under the staff signature
            ' folder. isValidExport later checks that this file exists.
            classTeacherSignaturePath = gDataPath & "linkedFiles/Staff/Signature/" & dtClassTeacher.Rows(0).Item("ClassTeacher")
        End If
    End Sub

    Private Sub getInternalFullName()
        Dim rowArr() As DataRow
        ' The internal assessments come from the chosen term only when the single-term option for
        ' courses 9 and 10 applies; otherwise Term 1 is used.
        If confirmCourse9Or10 And showSingleTermFor9And10 Then
            rowArr = dtAssessments.Select("AssessmentType='I' And TermId=" & cboTerm.SelectedValue)
        Else
            rowArr = dtAssessments.Select("AssessmentType='I' And TermId=" & gcnstTerm1Id)
        End If
        internalFullName = ""
        If rowArr.Length > 0 Then
            For i = 0 To rowArr.Length - 1
                ' Each assessment adds "Short : Name , ". For example, rows UT1/Unit Test 1 and
                ' UT2/Unit Test 2 build "UT1 : Unit Test 1 , UT2 : Unit Test 2 , ".
                internalFullName += rowArr(i).Item("AssessmentShort") & " : " & rowArr(i).Item("AssessmentName") & " , "
            Next
        End If
        ' The guard keeps Substring from running on an empty or very short string. When it runs,
        ' it cuts the trailing ", ", so with no internal assessments internalFullName stays empty.
        If internalFullName.Length > 2 Then
            internalFullName = internalFullName.Substring(0, internalFullName.Length - 2)
        End If
    End Sub

    'Promoted Class and Current Class Name
    Private Sub getConfirmCourseName()
        ' All courses are reloaded into dtConfirmCourses on every call. The selected course's
        ' ConfirmCourse value then picks the current and next class labels.
        dtConfirmCourses = getDataTable("SELECT * FROM  Courses", Nothing, Nothing)
        Dim dtRow As DataRow()
        ' When no course is selected, or the course id has no row, currentClass and promotedClass
        ' keep whatever values they held before.
        If cboCourse.SelectedValue <> -99999L Then
            dtRow = dtConfirmCourses.Select("CourseId=" & cboCourse.SelectedValue)
            If dtRow.Length > 0 Then
                'LKG
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseLKG Then
                    currentClass = "L.K.G"
                    promotedClass = "U.K.G"
                End If
                'UKG
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseUKG Then
                    currentClass = "U.K.G"
                    promotedClass = "I"
                End If
                'ONE
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseONE Then
                    currentClass = "I"
                    promotedClass = "II"
                End If
                'TWO
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseTwo Then
                    currentClass = "II"
                    promotedClass = "III"
                End If
                'THREE
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseThree Then
                    currentClass = "III"
                    promotedClass = "IV"
                End If
                'FOUR
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseFour Then
                    currentClass = "IV"
                    promotedClass = "V"
                End If
                'FIVE
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseFive Then
                    currentClass = "V"
                    promotedClass = "VI"
                End If
                'SIX
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseSix Then
                    currentClass = "VI"
                    promotedClass = "VII"
                End If
                'SEVEN
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseSeven Then
                    currentClass = "VII"
                    promotedClass = "VIII"
                End If
                'EIGHT
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseEight Then
                    currentClass = "VIII"
                    promotedClass = "IX"
                End If
                'NINE
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseNine Then
                    currentClass = "IX"
                    promotedClass = "X"
                End If
                'TEN
                If dtRow(0).Item("ConfirmCourse") = gcnstCourseTen Then
                    currentClass = "X"
                    promotedClass = "XI"
                End If
                'PLUSONE
                If dtRow(0).Item("ConfirmCourse") = gcnstCoursePlusOne Then
                    currentClass = "XI"
                    promotedClass = "XII"
                End If
                'PLUSTWO
                If dtRow(0).Item("ConfirmCourse") = gcnstCoursePlusTwo Then
                    currentClass = "XII"
                    promotedClass = ""
                End If
            End If
        End If
    End Sub

End Class
