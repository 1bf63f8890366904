' Saves this report form's layout options, checks that an upload and an export can proceed, and
' gathers the data and header labels used to build the final report card. The validators run as an
' ordered chain that stops at the first problem, shows it through uMsgE and usually moves focus to
' the control at fault. getData calls the data loaders in a fixed sequence, and the helpers here
' fill shared fields such as internalFullName, classTeacherSignaturePath, currentClass and
' promotedClass. Queries reuse the form-wide strQry and cmd fields, so each call overwrites what
' the previous one left there.
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.Reporting.WinForms

Imports eSSOnline
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Amazon
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Amazon.S3.Util

Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every option to SaveFormSettings under this form's Name, so each form keeps its own
    ''' set of keys. Check boxes are stored as Booleans and text boxes as their raw text, without
    ''' parsing.
    ''' </summary>
    Private Sub saveFormValues()

        SaveFormSettings(Me.Name, "SHOW_CO_SCHOLASTIC", chkShowCo_Scholastic_Subjects.Checked, conReg)
        SaveFormSettings(Me.Name, "SCHOOL_NAME", chkSchoolName.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_ADDRESS", chkAddress.Checked, conReg)
        SaveFormSettings(Me.Name, "REMARKS", chkRemarks.Checked, conReg)
        SaveFormSettings(Me.Name, "REMARKS_HEIGHT", txtRemarksHeight.Text, conReg)
        SaveFormSettings(Me.Name, "PRO_REMARKS", chkPromotionalRemarks.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_GRANDTOTAL", chkShowGrandTotal.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_GRADE_ONLY", chkGradeOnly.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_MARK_ONLY", chkShowMarkOnly.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_FILL_COLOR", chkShowFillColor.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_BORDER", chkShowBorder.Checked, conReg)
        ' An empty placeholder box is stored as 0 rather than an empty string, so a later numeric
        ' read of LOGO_HEIGHT_PLACEHOLDER has a number to work with.
        If txtLogoPlaceHolder.Text = "" Then
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", 0, conReg)
        Else
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", txtLogoPlaceHolder.Text, conReg)
        End If

        SaveFormSettings(Me.Name, "PRINCIPAL_SIGN", chkPrinciSignature.Checked, conReg)
        SaveFormSettings(Me.Name, "CLASS_TEACHER_SIGN", chkClassTeacherSignature.Checked, conReg)

        SaveFormSettings(Me.Name, "SHOW_TOOLS", chkShowTools.Checked, conReg)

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
        SaveFormSettings(Me.Name, "LOGO_TOP", txtLogoLeft.Text, conReg)
        SaveFormSettings(Me.Name, "LOGO_LEFT", txtLogoTop.Text, conReg)

        SaveFormSettings(Me.Name, "GRPAH", chkGraph.Checked, conReg)
        SaveFormSettings(Me.Name, "GRAPH_PATTERN", rdbPattern.Checked, conReg)
        SaveFormSettings(Me.Name, "GRAPH_COLOR", rdbColor.Checked, conReg)
        SaveFormSettings(Me.Name, "GRAPH_HEIGHT", txtGraphHeight.Text, conReg)
        SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT", txtGraphHeightPholder.Text, conReg)

        SaveFormSettings(Me.Name, "REPORT_NAME", txtReportName.Text, conReg)
        SaveFormSettings(Me.Name, "TRACKBAR_VAL", trackBar.Value, conReg)

        SaveFormSettings(Me.Name, "SHOW_RANK", chkShowRank.Checked, conReg)
        SaveFormSettings(Me.Name, "SHOW_PERCENTILE_RANK", chkShowPercentileRank.Checked, conReg)

        ' RANK_TYPE holds a single letter: "C" when course-wise rank is selected and "D" in every
        ' other case.
        If rdbCourseWiseRank.Checked Then
            SaveFormSettings(Me.Name, "RANK_TYPE", "C", conReg)
        Else
            SaveFormSettings(Me.Name, "RANK_TYPE", "D", conReg)
        End If

        ' SINGLE_PAGE and DOUBLE_PAGE are stored as two separate flags, one per radio button,
        ' rather than as a single mode value.
        If rdbSinglePage.Checked Then
            SaveFormSettings(Me.Name, "SINGLE_PAGE", True, conReg)
        Else
            SaveFormSettings(Me.Name, "SINGLE_PAGE", False, conReg)
        End If
        If rdbDoublePage.Checked Then
            SaveFormSettings(Me.Name, "DOUBLE_PAGE", True, conReg)
        Else
            SaveFormSettings(Me.Name, "DOUBLE_PAGE", False, conReg)
        End If
        ' Only selections 1, 2 and 3 are written. Any other SelectedValue skips the PRINT_PAGE
        ' write entirely.
        If cboPrint.SelectedValue = 1 Then
            SaveFormSettings(Me.Name, "PRINT_PAGE", 1, conReg)
        ElseIf cboPrint.SelectedValue = 2 Then
            SaveFormSettings(Me.Name, "PRINT_PAGE", 2, conReg)
        ElseIf cboPrint.SelectedValue = 3 Then
            SaveFormSettings(Me.Name, "PRINT_PAGE", 3, conReg)
        End If
        ' If both boxes are checked, both writes run and "BEST" is written last. If neither is
        ' checked, "ALL" is written.
        If chkAvg.Checked = True Then SaveFormSettings(Me.Name, "SHOW_PART_2_3", "AVG", conReg)
        If chkBest.Checked = True Then SaveFormSettings(Me.Name, "SHOW_PART_2_3", "BEST", conReg)
        If chkAvg.Checked = False And chkBest.Checked = False Then SaveFormSettings(Me.Name, "SHOW_PART_2_3", "ALL", conReg)
    End Sub

    ''' <summary>
    ''' Checks the four upload settings in a fixed order: installation, school, base address, then
    ''' bucket. Only the first empty one is reported, so a user with several blanks sees them one at
    ''' a time.
    ''' </summary>
    Private Function isValidUpload()
        If installationId = "" Then
            uMsgE("Set Installation Id")
            Return False
        ElseIf strSchoolId = "" Then
            uMsgE("Set eSS School Id")
            Return False
        ElseIf strBaseAddress = "" Then
            uMsgE("Set eSS Base Address ")
            Return False
        ElseIf strBucketName = "" Then
            uMsgE("Set eSS Bucket Name ")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs from cheap UI checks to file and database checks, returning False at the first failure.
    ''' A value of -99999 in a combo box is treated as "nothing selected".
    ''' </summary>
    Private Function isValidExport() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboDivision.SelectedValue = -99999 Then
            uMsgE("Select Division")
            cboDivision.Focus()
            Return False
        ElseIf confirmCourse9Or10 And showSingleTermFor9And10 And cboTerm.SelectedValue = -99999 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        ElseIf strSelStudCont = Nothing Then
            uMsgE("Select Student")
            btnSelStudents.Focus()
            Return False
        ElseIf chkCBSELogo.Checked And File.Exists(CbscLogoPath) = False Then
            uMsgE("CBSE Logo not set")
            Return False
        ElseIf chkLogo.Checked And File.Exists(schoolLogoPath) = False Then
            uMsgE("School Logo not set")
            Return False
        ElseIf chkPrinciSignature.Checked And File.Exists(signaturePath) = False Then
            uMsgE("Principal Signature not set")
            Return False
        ElseIf chkClassTeacherSignature.Checked And File.Exists(classTeacherSignaturePath) = False Then
            uMsgE("Class Teacher Signature not set")
            Return False
        ElseIf CBSELogoNotValid() Then
            Return False
        ElseIf schoolLogoNotValid() Then
            Return False
        ElseIf studentPhotoNotValid() Then
            Return False
        ElseIf graphNotValid() Then
            Return False
        ElseIf rdbSinglePage.Checked And chkShowTools.Checked And chkGraph.Checked Then
            uMsgE("Select Either 'Graph' or 'Show Tools in Co-Scholastic' Option")
            chkShowTools.Focus()
            Return False
        ElseIf setPromotionSetting() = False Then
            uMsgE("Course Promotion Settings not done")
            Return False
        ElseIf isRankGenerationDone() = False And (chkShowRank.Checked Or chkShowPercentileRank.Checked) Then
            uMsgE("Rank Generation not done")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True when the CBSE logo setup is incomplete. The name is inverted relative to
    ''' isValidExport. Top, left, height and width are tested in that order, and an unchecked logo
    ''' always passes.
    ''' </summary>
    Private Function CBSELogoNotValid() As Boolean
        Dim result As Boolean
        If chkCBSELogo.Checked Then
            If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then
                uMsgE("Enter CBSE Logo Top")
                txtCbseLogoTop.Focus()
                result = True
            ElseIf String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then
                uMsgE("Enter CBSE Logo Left")
                txtCbseLogoLeft.Focus()
                result = True
            ElseIf String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then
                uMsgE("Enter CBSE Logo Height")
                txtCbseLogoHeight.Focus()
                result = True
            ElseIf String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then
                uMsgE("Enter CBSE Logo Width")
                txtCbseLogoWidth.Focus()
                result = True
            Else
                result = False
            End If
        Else
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Same pattern as the CBSE logo check, but the fields are tested as height, width, left, then
    ''' top.
    ''' </summary>
    Private Function schoolLogoNotValid() As Boolean
        Dim result As Boolean

        If chkLogo.Checked Then
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                uMsgE("Enter School Logo Height")
                txtLogoHeight.Focus()
                result = True
            ElseIf String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                uMsgE("Enter School Logo Width")
                txtLogoWidth.Focus()
                result = True
            ElseIf String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                uMsgE("Enter School Logo Left")
                txtLogoLeft.Focus()
                result = True
            ElseIf String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                uMsgE("Enter School Logo Top")
                txtLogoTop.Focus()
                result = True
            Else
                result = False
            End If
        Else
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Only the graph height is required. The placeholder height is saved but never validated.
    ''' </summary>
    Private Function graphNotValid() As Boolean
        Dim result As Boolean

        If chkGraph.Checked Then
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                uMsgE("Enter Graph Height")
                txtGraphHeight.Focus()
                result = True
            Else
                result = False
            End If
        Else
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Position (top and left) is always required when the photo is shown. Size rules then depend
    ''' on the sizing mode.
    ''' </summary>
    Private Function studentPhotoNotValid() As Boolean
        Dim result As Boolean

        If chkStudentPhoto.Checked Then
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                uMsgE("Enter Student Photo Top")
                txtPhotoTop.Focus()
                result = True
            ElseIf String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                uMsgE("Enter Student Photo Left")
                txtPhotoLeft.Focus()
                result = True
            ElseIf rdbManualHW.Checked And String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeight.Focus()
                result = True
            ElseIf rdbManualHW.Checked And String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                uMsgE("Enter Student Photo Width")
                txtPhotoWidth.Focus()
                result = True
            ElseIf rdbAsPerProportion.Checked And rdbStudentPhotoHeight.Checked And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeightWidth.Focus()
                result = True
            ElseIf rdbAsPerProportion.Checked And rdbStudentPhotoWidth.Checked And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                uMsgE("Enter Student Photo Width")
                txtPhotoHeightWidth.Focus()
                result = True
            Else
                result = False
            End If
        Else
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Ranks count as generated when USATermRankList holds at least one row for the selected
    ''' course.
    ''' </summary>
    Private Function isRankGenerationDone() As Boolean
        strQry = "Select 1 from USATermRankList where CourseId=?"
        ' OleDb binds parameters by position, so the "@CourseId" name is only a label for the
        ' single ? placeholder. ExecuteScalar requires conSchool to be open.
        cmd = New OleDbCommand(strQry, conSchool)
        cmd.Parameters.AddWithValue("@CourseId", cboCourse.SelectedValue)
        ' ExecuteScalar returns Nothing when the query yields no rows, which is the "not
        ' generated" case.
        If cmd.ExecuteScalar() Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Loads everything the report needs by running the loaders one after another. The order
    ''' matters wherever a later step reads what an earlier one filled; for example,
    ''' getInternalFullName filters dtAssessments, which must already hold rows.
    ''' </summary>
    Private Sub getData()
        ' Getting Subject details
        getSubjectsTerm1()

        ' Getting internal and terminal assessments 
        getInternalTerminalAssessmentsTerm1()

        ' Getting study details and passport photo
        getStudentDetails()

        ' Getting student's optional subject
        getStudOptionSubject()

        ' Getting mark details Internal and Terminal assessments of all subjects
        getStudMarkDetails()

        ' Getting Grade of Scholastic Subjects
        getGradeTypeCholasticTerm1()

        ' Getting Grade of Co-scholastic  subjects
        getGradeType_Co_scholasticTerm1()

        ' Getting remarks
        getRemarks()

        ' Getting Values for Building Graph
        getGraphValuesTerm1()
        ' Graph values are fetched for both terms, even in single-term mode.
        getGraphValuesTerm2()

        'Getting Rank
        getRankTerm1()
        ' Rank is likewise fetched per term.
        getRankTerm2()

        ' getting subjects names of I and II terms which were allowed to enter marks of respective terms-->
        ' only for internal full name at down side of report.
        getSubjectsAndAssessments()

        'Get Internal full name
        getInternalFullName()

        ' Student Attendance 
        getStudentAttendance()

        ' Filling dtDataT1 data table
        FillDTDataTerm1()

        ' Fill dtDataT2
        fillDtDataTerm2()

        ' Getting Final setting details
        getFinalSettingDetailsTerm1()
        ' Final settings are read for term 1 and term 2 as a pair.
        getFinalSettingDetailsTerm2()

        ' Getting Confirm course name for displaying in header portion of Report
        getConfirmCourseName()

    End Sub

    ''' <summary>
    ''' Builds the class teacher's signature file path from the division's ClassTeacher column.
    ''' isValidExport later tests this path with File.Exists.
    ''' </summary>
    Private Sub getClassTeacherDetails()

        ' Reset first so that a division without a row leaves an empty path instead of the
        ' previous division's file.
        classTeacherSignaturePath = ""
        ' The division id is concatenated directly into the SQL text, so it must be a numeric
        ' SelectedValue for the query to parse.
        strQry = "SELECT Divisions.DivisionID, Divisions.ClassTeacher FROM Divisions where DivisionId=" & cboDivision.SelectedValue
        dtClassTeacher = getDataTable(strQry, conSchool)

        If dtClassTeacher.Rows.Count > 0 Then
            ' The ClassTeacher value is used as the file name under gDataPath's staff signature
            ' folder, with no extension added.
            classTeacherSignaturePath = gDataPath & "linkedFiles/Staff/Signature/" & dtClassTeacher.Rows(0)("ClassTeacher")
        End If
    End Sub


    ''' <summary>
    ''' Builds the legend of internal assessments shown at the foot of the report, as "Short : Name"
    ''' pairs separated by " , ".
    ''' </summary>
    Private Sub getInternalFullName()
        Dim drAssessments() As DataRow
        ' In single-term 9/10 mode the selected term's internals are listed. Otherwise the
        ' constant first term's internals are used.
        If confirmCourse9Or10 And showSingleTermFor9And10 Then
            drAssessments = dtAssessments.Select("AssessmentType='I' And TermId=" & cboTerm.SelectedValue)
        Else
            drAssessments = dtAssessments.Select("AssessmentType='I' And TermId=" & gcnstTerm1Id)
        End If


        internalFullName = ""
        If drAssessments.Length > 0 Then
            For i As Integer = 0 To drAssessments.Length - 1
                ' With two rows, FA1/Formative 1 and FA2/Formative 2, the loop produces "FA1 :
                ' Formative 1 , FA2 : Formative 2 , ".
                internalFullName += drAssessments(i)("AssessmentShort") & " : " & drAssessments(i)("AssessmentName") & " , "
            Next
        End If
        ' Dropping the last two characters removes the trailing ", ", which leaves "FA1 :
        ' Formative 1 , FA2 : Formative 2 " with one trailing space. With no rows the string stays
        ' empty.
        If internalFullName.Length > 2 Then
            internalFullName = internalFullName.Substring(0, internalFullName.Length - 2)
        Else
            internalFullName = internalFullName
        End If
    End Sub

    ''' <summary>
    ''' Sets the current and promoted class labels for the report header from the course's
    ''' ConfirmCourse value. The Courses table is reloaded on every call.
    ''' </summary>
    Private Sub getConfirmCourseName()
        dtConfirmCourses = getDataTable("SELECT * FROM  Courses")
        ' With no course selected, nothing is assigned, so currentClass and promotedClass keep
        ' whatever values they held before.
        If cboCourse.SelectedValue <> -99999 Then
            Dim drCourse() As DataRow = dtConfirmCourses.Select("CourseId=" & cboCourse.SelectedValue)
            If drCourse.Length > 0 Then
                ' Each mapping is a separate If, not ElseIf, so every comparison is evaluated. A
                ' ConfirmCourse matching none of the constants leaves both labels unchanged.
                If drCourse(0)("ConfirmCourse") = gcnstCourseLKG Then
                    currentClass = "L.K.G"
                    promotedClass = "U.K.G"
                End If
                If drCourse(0)("ConfirmCourse") = gcnstCourseUKG Then
                    currentClass = "U.K.G"
                    promotedClass = "I"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseONE Then
                    currentClass = "I"
                    promotedClass = "II"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseTwo Then
                    currentClass = "II"
                    promotedClass = "III"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseThree Then
                    currentClass = "III"
                    promotedClass = "IV"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseFour Then
                    currentClass = "IV"
                    promotedClass = "V"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseFive Then
                    currentClass = "V"
                    promotedClass = "VI"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseSix Then
                    currentClass = "VI"
                    promotedClass = "VII"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseSeven Then
                    currentClass = "VII"
                    promotedClass = "VIII"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseEight Then
                    currentClass = "VIII"
                    promotedClass = "IX"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseNine Then
                    currentClass = "IX"
                    promotedClass = "X"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCourseTen Then
                    currentClass = "X"
                    promotedClass = "XI"
                End If

                If drCourse(0)("ConfirmCourse") = gcnstCoursePlusOne Then
                    currentClass = "XI"
                    promotedClass = "XII"
                End If

                ' The last class has no next class, so promotedClass is cleared to an empty
                ' string.
                If drCourse(0)("ConfirmCourse") = gcnstCoursePlusTwo Then
                    currentClass = "XII"
                    promotedClass = ""
                End If

            End If
        End If
    End Sub

End Class
