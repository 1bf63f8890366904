' Loads the report card form's saved layout settings into its controls, checks the user's
' selections, and runs the export, print or upload. ExportOrPrint first sets the logo, signature
' and address values and resolves the class teacher's signature path. It then calls isValidExport,
' which tests selections, image files, layout fields and promotion settings in that order and
' stops at the first failure. On success it saves the form values and loads students, marks and
' related data through getData, plus the part 2 and part 3 data when co-scholastic subjects are
' shown, before calling export with the mode letter. For an upload, the result message depends on
' uploaded having set uploadStatus, and the remaining helpers format Excel rows and ranges.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Data.OleDb


Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits Form

    ''' <summary>
    ''' Reads each setting stored under this form's Name through getFormSettings and puts it into
    ''' the matching control, filling blank text fields with fixed defaults. The enabled and visible
    ''' states of dependent controls follow the loaded checkbox and radio values.
    ''' </summary>
    Private Sub getFormValues()
        chkSchoolName.Checked = getFormSettings(Me.Name, "SCHOOL_NAME", conReg, Nothing)
        txtLogoPlaceHolder.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", conReg, Nothing)
        ' A blank saved value falls back to 2, which is implicitly converted to the text "2".
        If String.IsNullOrWhiteSpace(txtLogoPlaceHolder.Text) Then txtLogoPlaceHolder.Text = 2

        chkPrinciSignature.Checked = getFormSettings(Me.Name, "PRINCIPAL_SIGN", conReg, Nothing)
        chkClassTeacherSignature.Checked = getFormSettings(Me.Name, "CLASS_TEACHER_SIGN", conReg, Nothing)
        chkRemarks.Checked = getFormSettings(Me.Name, "REMARKS", conReg, Nothing)
        txtRemarksHeight.Text = getFormSettings(Me.Name, "REMARKS_HEIGHT", conReg, Nothing)
        If String.IsNullOrWhiteSpace(txtRemarksHeight.Text) Then txtRemarksHeight.Text = 2

        ' Uses whatever value chkGraph holds when this runs, because this method loads no setting
        ' into it.
        If chkGraph.Checked = True Then
            txtGraphLeft.Enabled = True
            txtGraphHeight.Enabled = True
            txtGraphWidth.Enabled = True
        Else
            txtGraphLeft.Enabled = False
            txtGraphHeight.Enabled = False
            txtGraphWidth.Enabled = False
        End If
        txtGraphLeft.Text = getFormSettings(Me.Name, "GRAPH_LEFT", conReg, Nothing)
        txtGraphHeight.Text = getFormSettings(Me.Name, "GRAPH_HEIGHT", conReg, Nothing)
        txtGraphWidth.Text = getFormSettings(Me.Name, "GRAPH_WIDTH", conReg, Nothing)

        ' A True GRAPH_PATTERN flag selects pattern fill and anything else selects colour, so one
        ' of the two radio buttons ends up checked either way.
        If (getFormSettings(Me.Name, "GRAPH_PATTERN", conReg, Nothing)) = True Then
            rdbPattern.Checked = True
        Else
            rdbColor.Checked = True
        End If

        ' Same scheme for the graph kind: True picks the performance graph, otherwise
        ' rdbComaprisonGraph is checked.
        If (getFormSettings(Me.Name, "GRAPH_PERFORMANCE", conReg, Nothing)) = True Then
            rdbPerformanceGraph.Checked = True
        Else
            rdbComaprisonGraph.Checked = True
        End If
        chkStudentPhoto.Checked = getFormSettings(Me.Name, "STUDENT_PHOTO", conReg, Nothing)
        If chkStudentPhoto.Checked = True Then
            rdbManualHW.Enabled = True
            rdbAsPerProportion.Enabled = True
            rdbStudentPhotoHeight.Enabled = True
            rdbStudentPhotoWidth.Enabled = True
        Else
            rdbManualHW.Enabled = False
            rdbAsPerProportion.Enabled = False
            rdbStudentPhotoHeight.Enabled = False
            rdbStudentPhotoWidth.Enabled = False
        End If
        txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP", conReg, Nothing)
        txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT", conReg, Nothing)
        txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT", conReg, Nothing)
        txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH", conReg, Nothing)
        txtPhotoHeightWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_WIDTH", conReg, Nothing)

        ' When the saved value is blank, the photo uses top 0, left 1.2, a manual size of 3.5 by
        ' 2.5, and 2.5 for the single proportional dimension.
        If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then txtPhotoTop.Text = 0
        If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then txtPhotoLeft.Text = 1.2
        If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then txtPhotoHeight.Text = 3.5
        If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then txtPhotoWidth.Text = 2.5
        If String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then txtPhotoHeightWidth.Text = 2.5

        ' Manual mode shows separate height and width boxes. Proportional mode hides them and
        ' shows one box, txtPhotoHeightWidth, whose meaning (height or width) follows the
        ' PROPOTION_HEIGHT setting.
        If (getFormSettings(Me.Name, "MANUAL_H_W", conReg, Nothing)) = True Then
            rdbManualHW.Checked = True
            rdbAsPerProportion.Checked = False
            txtPhotoHeight.Visible = True
            txtPhotoWidth.Visible = True
            txtPhotoHeight.Enabled = True
            txtPhotoWidth.Enabled = True
            txtPhotoHeightWidth.Visible = False
            rdbStudentPhotoHeight.Visible = False
            rdbStudentPhotoWidth.Visible = False
        Else
            If (getFormSettings(Me.Name, "PROPOTION_HEIGHT", conReg, Nothing)) = True Then
                rdbStudentPhotoHeight.Checked = True
            Else
                rdbStudentPhotoWidth.Checked = True
            End If
            rdbManualHW.Checked = False
            rdbAsPerProportion.Checked = True
            txtPhotoHeight.Visible = False
            txtPhotoWidth.Visible = False
            If chkStudentPhoto.Checked = True Then
                txtPhotoHeight.Enabled = False
                txtPhotoWidth.Enabled = False
            End If

            txtPhotoHeightWidth.Visible = True
        End If

        ' The enabled state here depends only on chkStudentPhoto and replaces what the mode branch
        ' above set. The visibility chosen in that branch is kept.
        If chkStudentPhoto.Checked = True Then
            txtPhotoHeight.Enabled = True
            txtPhotoWidth.Enabled = True
            txtPhotoHeightWidth.Enabled = True
            txtPhotoTop.Enabled = True
            txtPhotoLeft.Enabled = True
        Else
            txtPhotoHeight.Enabled = False
            txtPhotoWidth.Enabled = False
            txtPhotoHeightWidth.Enabled = False
            txtPhotoTop.Enabled = False
            txtPhotoLeft.Enabled = False
        End If
        chkLogo.Checked = getFormSettings(Me.Name, "SCHOOL_LOGO", conReg, Nothing)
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
        txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT", conReg, Nothing)
        txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH", conReg, Nothing)
        txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_TOP", conReg, Nothing)
        txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_LEFT", conReg, Nothing)
        chkCBSELogo.Checked = getFormSettings(Me.Name, "CBSE_LOGO", conReg, Nothing)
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
        txtCbseLogoTop.Text = getFormSettings(Me.Name, "CBSE_LOGO_TOP", conReg, Nothing)
        txtCbseLogoLeft.Text = getFormSettings(Me.Name, "CBSE_LOGO_LEFT", conReg, Nothing)
        txtCbseLogoHeight.Text = getFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", conReg, Nothing)
        txtCbseLogoWidth.Text = getFormSettings(Me.Name, "CBSE_LOGO_WIDTH", conReg, Nothing)

        ' When blank, the CBSE logo is placed at top 0 and left 0 with height 2.5 and width 2.2.
        If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) Then txtCbseLogoTop.Text = 0
        If String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) Then txtCbseLogoLeft.Text = 0
        If String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) Then txtCbseLogoHeight.Text = 2.5
        If String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) Then txtCbseLogoWidth.Text = 2.2

        chkShowOnlyGrade.Checked = getFormSettings(Me.Name, "SHOW_ONLY_GRADE", conReg, Nothing)
        chkShowMarkOnly.Checked = getFormSettings(Me.Name, "SHOW_ONLY_MARK", conReg, Nothing)
        chkAddress.Checked = getFormSettings(Me.Name, "SHOW_ADDRESS", conReg, Nothing)
        chkShowCo_Scholastic_Subjects.Checked = getFormSettings(Me.Name, "SHOW_CO_SCHOLASTIC", conReg, Nothing)
        If chkShowCo_Scholastic_Subjects.Checked = True Then
            cbocoScholasticTerm.Enabled = True
        Else
            cbocoScholasticTerm.Enabled = False
        End If
        txtReportName.Text = getFormSettings(Me.Name, "REPORT_NAME", conReg, Nothing)
        ' An empty saved report name is replaced by a title that ends with gAcademicYearDesc.
        If txtReportName.Text = "" Then
            txtReportName.Text = "Periodic Assessment Report Card - Session " & gAcademicYearDesc
        End If
        getSchoolLogoSavedAndDefaultValues()
        getGraphSavedAndDefaultValues()
        ' A stored value of 0 resets the trackbar to 100. Any other value is assigned directly, so
        ' it must lie between the trackbar's Minimum and Maximum, or TrackBar.Value throws.
        Dim trackValue As Integer = getFormSettings(Me.Name, "TRACKBAR_VAL", conReg, Nothing)
        If trackValue = 0 Then
            trackBar.Value = 100
        Else
            trackBar.Value = trackValue
        End If

        chkShowRank.Checked = getFormSettings(Me.Name, "SHOW_RANK", conReg, Nothing)
        chkShowPercentileRank.Checked = getFormSettings(Me.Name, "SHOW_PERCENTILE_RANK", conReg, Nothing)
        ' The rank scope buttons matter only when some rank is shown. RANK_TYPE "C" selects
        ' course-wise and any other value selects division-wise.
        If chkShowRank.Checked = True Or chkShowPercentileRank.Checked = True Then
            If (getFormSettings(Me.Name, "RANK_TYPE", conReg, Nothing)) = "C" Then
                rdbCourseWiseRank.Checked = True
            Else
                rdbDivisionwiseRank.Checked = True
            End If
            rdbCourseWiseRank.Enabled = True
            rdbDivisionwiseRank.Enabled = True
        Else
            rdbCourseWiseRank.Enabled = False
            rdbDivisionwiseRank.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' val is a mode letter: "E", "P" or "U", each passed to export with False as the first
    ''' argument. Any other letter still validates, saves settings and loads data, but produces no
    ''' output.
    ''' </summary>
    Private Sub ExportOrPrint(val As String)
        ' These paths must be set before isValidExport, which checks with File.Exists that the
        ' selected logo and signature images exist.
        CbscLogoPath = gDataPath & "LOGOS\USACBSELogo"
        schoolLogoPath = gDataPath & "LOGOS\USALogo"
        signaturePath = gDataPath & "LOGOS\Signature"
        ' address1 joins four address parameters with single spaces, so blank parts leave extra
        ' spaces in the result.
        address1 = getParams("USA_ADDRESS1", conReg, Nothing)
        address1 &= " " & getParams("USA_ADDRESS2", conReg, Nothing)
        address1 &= " " & getParams("USA_ADDRESS3", conReg, Nothing)
        address1 &= " " & getParams("USA_ADDRESS4", conReg, Nothing)

        ' Runs before validation so classTeacherSignaturePath is filled for the class teacher
        ' signature check.
        getClassTeacherDetails()
        If isValidExport() = True Then
            saveFormValues()
            ' gDataPath is reassigned from getPath only after validation, so the logo and
            ' signature paths built above use the value it held on entry.
            gDataPath = getPath()
            ' dbStudentstr names the studentRegister table inside a separate Access file, in
            ' bracket form. This lets getStudentDetails join that table from a query run on
            ' conSchool.
            dbStudentstr = "[" & gDataPath & "Register.mdb;pwd=YOUR_DB_PASSWORD].studentRegister"

            getData()
            ' Part 2 and part 3 data load only when co-scholastic subjects are shown, each in the
            ' order subjects, trial marks, tools, tool marks.
            If chkShowCo_Scholastic_Subjects.Checked Then
                getPart2Subjects()
                getPart2TrialMarks()
                getPart2Tools()
                getPart2ToolMarks()
                getPart3Subjects()
                getPart3TrialMarks()
                getPart3Tools()
                getPart3ToolMarks()
            End If
            ' When noData is set, nothing is exported, a message is shown and focus returns to the
            ' student selection button.
            If noData = False Then
                If val = "E" Then
                    export(False, "E")
                ElseIf val = "P" Then
                    export(False, "P")
                ElseIf val = "U" Then
                    export(False, "U")
                    ' After an upload, both local folders under C:\SCPRN are deleted recursively,
                    ' including their contents, whether the upload succeeded or not.
                    If FileIO.FileSystem.DirectoryExists("C:\SCPRN\PeriodicalAssessmentReportCard") Then
                        Directory.Delete("C:\SCPRN\PeriodicalAssessmentReportCard", True)

                    End If
                    If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadPeriodicalAssessmentReportcard") Then
                        Directory.Delete("C:\SCPRN\TOWEB\RALLEREL\uploadPeriodicalAssessmentReportcard", True)
                    End If


                    ' The upload counts as successful when uploadStatus is positive, which
                    ' uploaded sets to 1.
                    If uploadStatus > 0 Then
                        uMsgI("Periodic Assessment Report Card uploading completed")
                    Else
                        uMsgI("Periodic Assessment Report Card Upload Failed")
                    End If
                End If
            Else
                uMsgE("Mark Entry not generated")
                btnSelStudents.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks the upload as done, so ExportOrPrint reports success.
    ''' </summary>
    Public Sub uploaded()
        uploadStatus = 1
    End Sub

    ''' <summary>
    ''' Looks up the selected division's ClassTeacher value and appends it to the staff signature
    ''' folder. With no matching row the path stays empty, File.Exists returns False for it, and
    ''' validation reports the signature as not set.
    ''' </summary>
    Private Sub getClassTeacherDetails()
        classTeacherSignaturePath = ""
        ' Val turns a non-numeric SelectedValue into 0 rather than failing.
        strQry = "SELECT Divisions.DivisionID, Divisions.ClassTeacher FROM Divisions where DivisionId=" & Val(cboDivision.SelectedValue)
        dtClassTeacher = getDataTable(strQry, conSchool, Nothing)
        If dtClassTeacher.Rows.Count > 0 Then
            classTeacherSignaturePath = gDataPath & "linkedFiles/Staff/Signature/" & dtClassTeacher.Rows(0).Item("ClassTeacher")
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order. The first failure shows a message, usually focuses the control
    ''' at fault, and returns False, so later checks are skipped.
    ''' </summary>
    Private Function isValidExport() As Boolean
        ' -99999 is treated as "nothing chosen" in each combo box, as the matching messages show.
        If cboCourse.SelectedValue = -99999L Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        ElseIf cboDivision.SelectedValue = -99999L Then
            uMsgE("Select Division")
            cboDivision.Focus()
            Return False
        ElseIf cboTerm.SelectedValue = -99999L Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        ElseIf cboPeriodicalAssessment.SelectedValue = -99999L Then
            uMsgE("Select Periodic Assessment Group")
            cboPeriodicalAssessment.Focus()
            Return False
        ElseIf strSelCont = Nothing Then
            uMsgE("Select Student")
            btnSelStudents.Focus()
            Return False
        ElseIf chkCBSELogo.Checked And Not File.Exists(CbscLogoPath) Then
            uMsgE("CBSE Logo not set")
            Return False
        ElseIf chkLogo.Checked And Not File.Exists(schoolLogoPath) Then
            uMsgE("School Logo not set")
            Return False
        ElseIf chkPrinciSignature.Checked And Not File.Exists(signaturePath) Then
            uMsgE("Principal Signature not set")
            Return False
        ElseIf chkClassTeacherSignature.Checked And Not File.Exists(classTeacherSignaturePath) Then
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
        ElseIf chkShowCo_Scholastic_Subjects.Checked And cbocoScholasticTerm.SelectedValue = -99999L Then
            uMsgE("Select Co-Scholastic Term")
            cbocoScholasticTerm.Focus()
            Return False
        End If

        ' Promotion settings are checked last. For the internal-or-terminal method, the assessment
        ' setup must pass containsPPt_MA_PF_SE when newTabulation is set, or containsPT_NB_SE
        ' otherwise; any other method is accepted.
        If Not setPromotionSetting() Then
            uMsgE("Course Promotion Settings not done")
            Return False
        End If
        If promotionMethodId = Val(genumPromotionMethod.proMtInternalorTerminal) Then 'Internal or terminal
            If newTabulation Then
                If Not containsPPt_MA_PF_SE Then
                    uMsgE("Can't show Report Card; Incorrect Periodic Assessment Settings")
                    Return False
                Else
                    Return True
                End If
            Else
                If Not containsPT_NB_SE Then
                    uMsgE("Can't show Report Card; Incorrect Periodic Assessment Settings")
                    Return False
                Else
                    Return True
                End If
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' With the CBSE logo on, reports the first blank field among top, left, height and width, with
    ''' a message and focus, and returns True. Only blankness is tested, not whether the text is a
    ''' number. When the logo is off it returns False.
    ''' </summary>
    Private Function CBSELogoNotValid() As Boolean
        If chkCBSELogo.Checked = True Then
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
    ''' Same scheme for the school logo, in the order height, width, left, top.
    ''' </summary>
    Private Function schoolLogoNotValid() As Boolean
        If chkLogo.Checked = True Then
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
    ''' Same scheme for the graph, in the order left, width, height, and only while chkGraph is
    ''' checked.
    ''' </summary>
    Private Function graphNotValid() As Boolean
        If chkGraph.Checked = True Then
            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                uMsgE("Enter Graph Left")
                txtGraphLeft.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                uMsgE("Enter Graph Width")
                txtGraphWidth.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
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
    ''' With the photo on, top and left are always required. Manual mode needs both height and
    ''' width. Proportional mode needs the single shared box, and the message names height or width
    ''' according to the chosen radio button.
    ''' </summary>
    Private Function studentPhotoNotValid() As Boolean
        If chkStudentPhoto.Checked = True Then
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                uMsgE("Enter Student Photo Top")
                txtPhotoTop.Focus()
                Return True
            ElseIf String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                uMsgE("Enter Student Photo Left")
                txtPhotoLeft.Focus()
                Return True
            ElseIf rdbManualHW.Checked = True And String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeight.Focus()
                Return True
            ElseIf rdbManualHW.Checked = True And String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                uMsgE("Enter Student Photo Width")
                txtPhotoWidth.Focus()
                Return True
            ElseIf rdbAsPerProportion.Checked = True And rdbStudentPhotoHeight.Checked = True And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeightWidth.Focus()
                Return True
            ElseIf rdbAsPerProportion.Checked = True And rdbStudentPhotoWidth.Checked = True And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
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
    ''' Sets consecutive row heights starting at row FirstCol. For example, FirstCol 3 with heights
    ''' 15 and 20 sets row 3 to 15 and row 4 to 20. A FirstCol of 0 or less does nothing, since
    ''' Excel rows start at 1.
    ''' </summary>
    Private Sub xlSetRowHeight(xlsheet As Excel.Worksheet, FirstCol As Integer, ParamArray heights() As Decimal)
        Dim cnt As Integer
        cnt = FirstCol
        If FirstCol > 0 Then
            Dim j As Integer
            With xlsheet
                j = 0
                For cnt = FirstCol To FirstCol + heights.Count - 1
                    .Rows(cnt).RowHeight = heights(j)
                    j += 1
                Next
            End With
        End If
    End Sub
    ''' <summary>
    ''' xlsheet.Range(rowNum, colNum) takes two cell references, such as "A1" and "D1", and formats
    ''' the block between them. rgbColors must contain at least three comma-separated parts, because
    ''' the first three are read for the fill colour.
    ''' </summary>
    Private Sub setCellValues(xlsheet As Excel.Worksheet, rowNum As String, colNum As String, merge As Boolean, bold As Boolean, fontSize As Integer, Optional HAlign As Boolean = False, Optional val As String = "", Optional wrap As Boolean = False, Optional rgbColors As String = "")
        Dim xlRange As Excel.Range = xlsheet.Range(rowNum, colNum)
        If merge = True Then
            xlRange.Merge()
        End If
        If bold = True Then
            xlRange.Font.Bold = True
        End If
        xlRange.Font.Size = fontSize
        If HAlign = True Then
            xlRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        End If
        ' Vertical alignment is always centred. Horizontal centring is applied only when HAlign is
        ' True.
        xlRange.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        xlRange.Value = val
        If wrap = True Then
            ' This sets WrapText on the range alone, not on its shared style.
            xlRange.WrapText = True
        End If
        ' For example, "255,255,0" splits into three strings that are implicitly converted to
        ' numbers for RGB(255, 255, 0).
        Dim colors() As String = Split(rgbColors, ",")
        xlRange.Interior.Color = RGB(colors(0), colors(1), colors(2))

        ' Drops this method's reference to the COM range object.
        xlRange = Nothing
    End Sub
    ''' <summary>
    ''' Runs the data loaders in a fixed sequence, starting with student details and marks.
    ''' </summary>
    Private Sub getData()
        getStudentDetails()
        getStudMarkDetails()

        getPeriodicalAssessments()
        getSubjects()
        getStudOptionSubject()
        getGradeType()
        getGradeType_Co_scholastic()
        getGraphDetails()
        getRemarks()
        getRank()
    End Sub
    Private Sub getStudentDetails()

        ' Joins students to their division, guardian relation and the register table named by
        ' dbStudentstr, keeping only the admission numbers in strSelCont, ordered by class number
        ' and then name. The inner joins drop students without a matching relation or register
        ' row. strSelCont is inserted into IN(...) as it stands, so it must be a list of values
        ' that is valid there.
        strQry = "SELECT Students.AdmissionNo, Students.Name, Students.AdmissionNoActual, Students.ClassNo, Students.DivisionID, Divisions.Description as Class, Students.GName, Students.GRelationID, Relations.Description as Relation,reg.DOB,reg.MotherName,FatherName FROM
                  (((Students INNER JOIN Divisions ON Divisions.DivisionId=Students.DivisionID)
                  INNER JOIN Relations ON Relations.RelationID = Students.GRelationID)
                  INNER JOIN  (SELECT *  FROM " & dbStudentstr & " ) AS reg ON Students.AdmissionNo= reg.AdmissionNo) WHERE Students.AdmissionNo IN(" & strSelCont & ") ORDER BY Students.ClassNo,Students.Name"
        dtStudentPersonalDetails = getDataTable(strQry, conSchool, Nothing)
    End Sub

End Class
