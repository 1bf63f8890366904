' Persists the report-card options chosen on this form, lets the user pick students through the
' shared selection dialog, and checks that the form is complete before export. Every option is
' written through SaveFormSettings under this form's name on conReg, apart from one flag that goes
' through setFormOptions. Student picking builds a term filter, can hide terminated students who
' have no marks in those terms, and then opens frmSelectPanel1, whose selection comes back in
' strSelCont. Validation runs its checks in a fixed order, stops at the first failure, shows a
' message and usually focuses the control at fault.
Imports System.IO
Imports RALLEREL.ReportViewer.LocalReport
Imports System.Data.OleDb
Imports System.Math

Partial Public Class frmTermReportCardAdvanced
    Inherits Form

#Region "Function"

    ''' <summary>
    ''' Writes every option under a key scoped by Me.Name, so another form using the same key names
    ''' keeps separate values. Text box contents are stored exactly as typed, with no numeric check
    ''' here; the size and position checks live in the validation helpers below.
    ''' </summary>
    Private Sub saveFormValues()
        SaveFormSettings(Me.Name, "SHOW_CO_SCHOLASTIC", chkShowCo_Scholastic_Subjects.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_PERCENTAGE_AND_GRANDTOTAL", chkShwPercAndGrtot.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SCHOOL_NAME", chkSchoolName.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_ADDRESS", chkAddress.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "REMARKS", chkRemarks.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "FROM_REMARKSENTRY", rdbFromRemarksEntry.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "FROM_GRADE", rdbFromGrade.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "CO_SCHOLASTIC_REMARKS", chkCoSchoRemarks.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "PRO_REMARKS", chkPromotionalRemarks.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_GRANDTOTAL", chkShowGrandTotal.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_FILL_COLOR", chkShowFillColor.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_BORDER", chkShowBorder.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_MARK_ONLY", chkShowMarkOnly.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_ADD_TOTAL", chkShowAdditionalTotal.Checked, conReg, Nothing)
        ' An empty placeholder box is stored as 0, so this key is never written empty, unlike the
        ' other size boxes, which are saved as typed.
        If txtLogoPlaceHolder.Text = "" Then
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", 0, conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", txtLogoPlaceHolder.Text, conReg, Nothing)
        End If
        SaveFormSettings(Me.Name, "SHOW_ONLY_GRADE", chkShowOnlyGrade.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "PRINCIPAL_SIGN", chkPrinciSignature.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "CLASS_TEACHER_SIGN", chkClassTeacherSignature.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_TOOLS", chkShowTools.Checked, conReg, Nothing)
        ' This flag goes through setFormOptions with the literal Check or UnCheck and a hard-coded
        ' form name, not through SaveFormSettings. The two radio buttons that follow are saved the
        ' usual way.
        If chkShowPromotionGrade.Checked = True Then
            setFormOptions("CHECK_SHOW_PROMOTION_GRADE", "Check", "frmTermReportCardAdvanced")
        Else
            setFormOptions("CHECK_SHOW_PROMOTION_GRADE", "UnCheck", "frmTermReportCardAdvanced")
        End If
        SaveFormSettings(Me.Name, "SHOW_PROMOTION_GRADE", rdbPromotionGrade.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_OVERALL_GRADE", rdbOverAllGrade.Checked, conReg, Nothing)

        SaveFormSettings(Me.Name, "CBSE_LOGO", chkCBSELogo.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "CBSE_LOGO_TOP", txtCbseLogoTop.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "CBSE_LOGO_LEFT", txtCbseLogoLeft.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", txtCbseLogoHeight.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "CBSE_LOGO_WIDTH", txtCbseLogoWidth.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "STUDENT_PHOTO", chkStudentPhoto.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "MANUAL_H_W", rdbManualHW.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "AS_PER_PROPORTION", rdbAsPerProportion.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT", txtPhotoHeight.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH", txtPhotoWidth.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "PROPOTION_HEIGHT", rdbStudentPhotoHeight.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "PROPOTION_WIDTH", rdbStudentPhotoWidth.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_WIDTH", txtPhotoHeightWidth.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "STUD_PHOTO_TOP", txtPhotoTop.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT", txtPhotoLeft.Text, conReg, Nothing)

        SaveFormSettings(Me.Name, "SCHOOL_LOGO", chkLogo.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "LOGO_HEIGHT", txtLogoHeight.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "LOGO_WIDTH", txtLogoWidth.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "LOGO_TOP", txtLogoLeft.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "LOGO_LEFT", txtLogoTop.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "GRPAH", chkGraph.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "GRAPH_PATTERN", rdbPattern.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "GRAPH_COLOR", rdbColor.Checked, conReg, Nothing)
        ' Graph geometry is kept in two key sets: CASE1 when tools are shown and CASE2 otherwise.
        ' The same four text boxes feed both sets, so saving only overwrites the set for the
        ' current mode and the other mode keeps its last values.
        If chkShowTools.Checked = True Then
            SaveFormSettings(Me.Name, "CASE1_GRAPH_LEFT", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "CASE1_GRAPH_HEIGHT", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "CASE1_GRAPH_WIDTH", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "CASE1_GRAPH_PLACEHOLDER_HEIGHT", txtGraphHeightPholder.Text, conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "CASE2_GRAPH_LEFT", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "CASE2_GRAPH_HEIGHT", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "CASE2_GRAPH_WIDTH", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "CASE2_GRAPH_PLACEHOLDER_HEIGHT", txtGraphHeightPholder.Text, conReg, Nothing)
        End If

        SaveFormSettings(Me.Name, "REPORT_NAME", txtReportName.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "TRACKBAR_VAL", trackBar.Value, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_RANK", chkShowRank.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_PERCENTILE_RANK", chkShowPercentileRank.Checked, conReg, Nothing)
        ' Rank type is stored as a single letter: C when course-wise is checked and D for any
        ' other state of the radio group.
        If rdbCourseWiseRank.Checked = True Then
            SaveFormSettings(Me.Name, "RANK_TYPE", "C", conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "RANK_TYPE", "D", conReg, Nothing)
        End If
        SaveFormSettings(Me.Name, "REMARKS_HEIGHT", txtRemarksHeight.Text, conReg, Nothing)

    End Sub

    ''' <summary>
    ''' Builds an optional exclusion list of admission numbers, then configures and opens the
    ''' student selection dialog. The list is only filled when the Params flag below is set.
    ''' </summary>
    Private Sub showStudents()
        Dim objCmd As New OleDbCommand
        Dim admList As String = ""
        Dim termCondition As String = ""
        ' Turns the term combo value into a SQL condition. Any ordinary id becomes, for example, "
        ' TermId=5". -9999 becomes the three global term ids. -9998 uses the comma list held in
        ' cboTerm.Tag. -99999, which validation treats as no term chosen, gives " 1=1 " so that
        ' marks from every term count.
        If cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue <> -9998 And cboTerm.SelectedValue <> -9999 Then
            termCondition = " TermId=" & cboTerm.SelectedValue
        ElseIf cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue = -9999 Then
            termCondition = " TermId in (" & gcnstTerm1Id & "," & gcnstTerm2Id & "," & gcnstTerm3Id & ")"
        ElseIf cboTerm.SelectedValue <> -99999 And cboTerm.SelectedValue = -9998 Then
            termCondition = " TermId in (" & cboTerm.Tag & ")"
        Else
            termCondition = " 1=1 "
        End If
        ' The exclusion only runs when Params holds this key with SValue 'True'. ExecuteScalar
        ' returns Nothing when no row matches, so in that case admList stays empty and nobody is
        ' hidden.
        strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)='Avoid_Terminated_Students_without_MarkEntry') AND ((Params.SValue)='True'))"
        Dim cmd As New OleDbCommand(strQry, conReg)
        If cmd.ExecuteScalar() IsNot Nothing Then
            Dim dt As New DataTable
            ' Loads only the terminated students of the selected course. The extra IsMarkEntry
            ' column records whether each of them is to be hidden.
            strQry = "Select Students.AdmissionNo, Students.Name, Students.CourseID, Students.DivisionID, Students.TerminationStatus
                      From Students
                      Where (((Students.CourseID) = " & cboCourse.SelectedValue & ") And ((Students.TerminationStatus) = True))"
            dt = getDataTable(strQry, conSchool, Nothing)
            dt.Columns.Add("IsMarkEntry")
            If dt.Rows.Count > 0 Then
                ' Sums term marks for each admission number among students that have a division,
                ' limited by the term condition. Only the presence of an admission number in this
                ' result is used below; the totals and their order are not read.
                strQry = "SELECT * FROM (SELECT USACourseFinalOverAll.AdmissionNo, Sum(USACourseFinalTerm.TermMark) AS TotalMark 
                        FROM (Students INNER JOIN USACourseFinalOverAll ON Students.AdmissionNo = USACourseFinalOverAll.AdmissionNo)
                        INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId 
                        WHERE CourseId=" & cboCourse.SelectedValue & " AND ((Students.DivisionID) Is not Null) AND  " & termCondition & "
                        GROUP BY USACourseFinalOverAll.AdmissionNo)A
                        ORDER BY TotalMark DESC"
                Dim dtMark As DataTable = getDataTable(strQry, conSchool, Nothing)
                admList = ""
                Dim delResult As New DataTable
                delResult = dt.Clone()
                If dtMark.Rows.Count > 0 Then

                    ' A terminated student with no row in dtMark gets IsMarkEntry 1 and is copied
                    ' into delResult; one with marks stays 0 and is kept visible.
                    For i As Integer = 0 To dt.Rows.Count - 1
                        dt.Rows(i)("IsMarkEntry") = 0
                        If dtMark.Select("AdmissionNo = " & dt.Rows(i)("AdmissionNo")).Length = 0 Then
                            dt.Rows(i)("IsMarkEntry") = 1
                            Dim r As DataRow
                            r = dt.Rows(i)
                            delResult.ImportRow(r)
                        End If
                    Next
                Else
                    ' With no marks at all for the terms, every terminated student of the course
                    ' is marked for hiding.
                    For i As Integer = 0 To dt.Rows.Count - 1
                        dt.Rows(i)("IsMarkEntry") = 1
                        Dim r As DataRow
                        r = dt.Rows(i)
                        delResult.ImportRow(r)
                    Next
                End If

                ' Every row in delResult had IsMarkEntry set to 1 before ImportRow, so the
                ' position-based comma never leaves a trailing separator. For example, rows 101,
                ' 102 and 103 give "101,102,103".
                If delResult.Rows.Count > 0 Then
                    For i As Integer = 0 To delResult.Rows.Count - 1
                        If delResult.Rows(i)("IsMarkEntry") = 1 Then
                            admList &= delResult.Rows(i)("AdmissionNo").ToString
                            admList &= If(i < delResult.Rows.Count - 1, ",", String.Empty)
                        End If
                    Next
                End If
            End If
        End If
        ' Configures the shared picker and shows it modally. currCheck passes the current
        ' selection in, so earlier choices are preserved.
        With frmSelectPanel1
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''",
                           "''", "''", "''", "''", "''")

            .currTable = "Students"
            .currOrderBy = "ClassNo,Name"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 105
            .currTop = Me.Location.Y + 140
            .currConn = conSchool
            ' The filter is by division only. When course or division is unset, "1=2" matches no
            ' row, so the dialog opens empty instead of listing all students.
            If cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue <> -99999 Then
                .currWhere = "Students.DivisionID=" & cboDivision.SelectedValue
            Else
                .currWhere = "1=2"
            End If
            ' Hidden students are appended as a NOT IN clause. This only happens when the
            ' exclusion above produced at least one admission number.
            If admList <> "" Then
                .currWhere &= " And ((Students.AdmissionNo) Not In (" & admList & ")) "
            End If
            .currFormHW(275, 600)
            .currCapName1 = "Name"
            .currCapName2 = "Admission No."
            .currCapName3 = "Class No."
            .currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            .currCheck = strSelCont
            .currColNeeded = .currCapName3
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Shows the selection in txtStudent. A comma list such as "12,15,19" splits into 3 parts and
    ''' shows "3 Students Selected". A single id is looked up for its name. Splitting an empty
    ''' string still gives one element, so an empty selection reaches the inner branch, where an
    ''' empty strSelCont clears the text instead of querying.
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)
        Dim arr = Split(studId, ",")
        If arr.Length = 1 Then
            If strSelCont <> String.Empty Then
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= " & studId
                cmd = New OleDbCommand(strQry, conSchool)
                txtStudent.Text = cmd.ExecuteScalar
            Else
                txtStudent.Text = ""
            End If
        Else
            txtStudent.Text = arr.Length & " Students Selected"
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when every check passes. The order matters: required combos come first,
    ''' then image files for checked options, then layout fields, then option conflicts, then
    ''' promotion settings, and the remark term last. Each failure shows one message and returns at
    ''' once.
    ''' </summary>
    Private Function isValidExport() As Boolean
        'Course
        If cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        End If

        'Division
        If cboDivision.SelectedValue = -99999 Then
            uMsgE("Select Division")
            cboDivision.Focus()
            Return False
        End If

        'Term Id
        If cboTerm.SelectedValue = -99999 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        End If

        'Student Id list
        If strSelCont = Nothing Then
            uMsgE("Select Student")
            btnSelStudents.Focus()
            Return False
        End If

        ' Each image file must exist only when its option is checked. These checks show a message
        ' but do not move focus.
        If chkCBSELogo.Checked And Not File.Exists(CbscLogoPath) Then
            uMsgE("CBSE Logo not set")
            Return False
        End If

        If chkLogo.Checked And Not File.Exists(schoolLogoPath) Then
            uMsgE("School Logo not set")
            Return False
        End If

        If chkPrinciSignature.Checked And Not File.Exists(signaturePath) Then
            uMsgE("Principal Signature not set")
            Return False
        End If

        If chkClassTeacherSignature.Checked And Not File.Exists(classTeacherSignaturePath) Then
            uMsgE("Class Teacher Signature not set")
            Return False
        End If

        ' The helpers return True when something is wrong, the opposite sense of this function.
        ' Each has already shown its own message and set focus.
        If CBSELogoNotValid() Then Return False

        If schoolLogoNotValid() Then Return False

        If studentPhotoNotValid() Then Return False

        If graphNotValid() Then Return False
        'CoScholastic Term
        If chkShowCo_Scholastic_Subjects.Checked = True And cbocoScholasticTerm.SelectedValue = -99999 Then
            uMsgE("Select Co-Scholastic Term")
            cbocoScholasticTerm.Focus()
            Return False
        End If

        ' Graph and tools cannot both be on. This matches the separate CASE1 and CASE2 graph keys
        ' used when saving.
        If chkShowTools.Checked And chkGraph.Checked Then
            uMsgE("Select Either 'Graph' or 'Show Tools in Co-Scholastic' Option")
            chkShowTools.Focus()
            Return False
        End If

        ' The outcome of setPromotionSetting decides this step. A False result stops export with a
        ' generic message.
        If Not setPromotionSetting() Then
            uMsgE("Course Promotion Settings not done")
            Return False
        End If

        'Term ID for Remark
        If chkRemarks.Checked = True And cboTermRemark.SelectedValue = -99999 Then
            uMsgE("Select Term for Remark")
            cboTermRemark.Focus()
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' When the CBSE logo is checked, top, left, height and width are tested in that order, and the
    ''' first blank one is reported. Whitespace-only counts as blank; numeric content is not
    ''' checked. An unchecked logo always passes.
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
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same pattern as the CBSE check, but in the order height, width, left, top.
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
        End If
        Return False
    End Function

    ''' <summary>
    ''' Only left, width and height are required for the graph. The placeholder height box that
    ''' saveFormValues also stores is not checked.
    ''' </summary>
    Private Function graphNotValid() As Boolean
        If chkGraph.Checked Then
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
        End If
        Return False

    End Function

    ''' <summary>
    ''' Top and left are always required when the photo is shown. In manual mode both height and
    ''' width are needed. In proportion mode only the single txtPhotoHeightWidth box is needed, and
    ''' the message names height or width according to which proportion radio is set. If neither
    ''' proportion radio is set, no size is required.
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
        End If
        Return False
    End Function

#End Region

End Class
