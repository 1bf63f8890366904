' Stores the report card form's layout options, drives a shared selection dialog for students and
' terms, and checks the inputs an Excel export needs. saveFormValues writes every option as a
' string under the form's name through SaveFormSettings on conReg. showStudents and showTerms load
' frmSelectPanel1 with a table, a filter, columns and the current selection string, then open it
' modally; loadStudents turns a comma-separated list of admission numbers into the student text
' box. isValidExport runs a fixed chain of checks and stops at the first one that fails. Its
' class-teacher signature check reads classTeacherSignaturePath, which getClassTeacherDetails
' sets, so that method must run first for the current division; setCellValues writes and formats
' one Excel cell.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmTermReportCard
    Inherits System.Windows.Forms.Form

#Region "Pages Saving And showing"
    ''' <summary>
    ''' Each option is stored as text under this form's name and a fixed key, with booleans written
    ''' through CStr as "True" or "False". Keys are stored exactly as spelled here, so any code that
    ''' reads them back must use the same strings.
    ''' </summary>
    Private Sub saveFormValues()
        SaveFormSettings(Me.Name, "SHOW_CO_SCHOLASTIC", CStr(chkShowCo_Scholastic_Subjects.Checked), conReg)
        SaveFormSettings(Me.Name, "CO_CHOLASTIC_TERM", CStr(cbocoScholasticTerm.SelectedValue), conReg)
        SaveFormSettings(Me.Name, "SCHOOL_NAME", CStr(chkSchoolName.Checked), conReg)
        SaveFormSettings(Me.Name, "SHOW_ADDRESS", CStr(chkAddress.Checked), conReg)
        SaveFormSettings(Me.Name, "REMARKS", CStr(chkRemarks.Checked), conReg)
        SaveFormSettings(Me.Name, "PRO_REMARKS", CStr(chkPromotionalRemarks.Checked), conReg)
        SaveFormSettings(Me.Name, "SHOW_GRANDTOTAL", CStr(chkShowGrandTotal.Checked), conReg)
        SaveFormSettings(Me.Name, "SHOW_FILL_COLOR", CStr(chkShowFillColor.Checked), conReg)
        SaveFormSettings(Me.Name, "SHOW_BORDER", CStr(chkShowBorder.Checked), conReg)
        SaveFormSettings(Me.Name, "SHOW_MARK_ONLY", CStr(chkShowMarkOnly.Checked), conReg)
        ' An empty placeholder is stored as "0" so this key always holds a number; every other
        ' text box is saved as typed, even when blank.
        If txtLogoPlaceHolder.Text = "" Then
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", CStr(0), conReg)
        Else
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", txtLogoPlaceHolder.Text, conReg)
        End If
        SaveFormSettings(Me.Name, "SHOW_ONLY_GRADE", CStr(chkShowOnlyGrade.Checked), conReg)
        SaveFormSettings(Me.Name, "PRINCIPAL_SIGN", CStr(chkPrinciSignature.Checked), conReg)
        SaveFormSettings(Me.Name, "CLASS_TEACHER_SIGN", CStr(chkClassTeacherSignature.Checked), conReg)
        SaveFormSettings(Me.Name, "SHOW_TOOLS", CStr(chkShowTools.Checked), conReg)
        SaveFormSettings(Me.Name, "CBSE_LOGO", CStr(chkCBSELogo.Checked), conReg)
        SaveFormSettings(Me.Name, "CBSE_LOGO_TOP", txtCbseLogoTop.Text, conReg)
        SaveFormSettings(Me.Name, "CBSE_LOGO_LEFT", txtCbseLogoLeft.Text, conReg)
        SaveFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", txtCbseLogoHeight.Text, conReg)
        SaveFormSettings(Me.Name, "CBSE_LOGO_WIDTH", txtCbseLogoWidth.Text, conReg)
        SaveFormSettings(Me.Name, "STUDENT_PHOTO", CStr(chkStudentPhoto.Checked), conReg)
        SaveFormSettings(Me.Name, "MANUAL_H_W", CStr(rdbManualHW.Checked), conReg)
        SaveFormSettings(Me.Name, "AS_PER_PROPORTION", CStr(rdbAsPerProportion.Checked), conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT", txtPhotoHeight.Text, conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH", txtPhotoWidth.Text, conReg)
        SaveFormSettings(Me.Name, "PROPOTION_HEIGHT", CStr(rdbStudentPhotoHeight.Checked), conReg)
        SaveFormSettings(Me.Name, "PROPOTION_WIDTH", CStr(rdbStudentPhotoWidth.Checked), conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_WIDTH", txtPhotoHeightWidth.Text, conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_TOP", txtPhotoTop.Text, conReg)
        SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT", txtPhotoLeft.Text, conReg)
        SaveFormSettings(Me.Name, "SCHOOL_LOGO", CStr(chkLogo.Checked), conReg)
        SaveFormSettings(Me.Name, "LOGO_HEIGHT", txtLogoHeight.Text, conReg)
        SaveFormSettings(Me.Name, "LOGO_WIDTH", txtLogoWidth.Text, conReg)
        SaveFormSettings(Me.Name, "LOGO_TOP", txtLogoLeft.Text, conReg)
        SaveFormSettings(Me.Name, "LOGO_LEFT", txtLogoTop.Text, conReg)
        SaveFormSettings(Me.Name, "GRPAH", CStr(chkGraph.Checked), conReg)
        SaveFormSettings(Me.Name, "GRAPH_PATTERN", CStr(rdbPattern.Checked), conReg)
        SaveFormSettings(Me.Name, "GRAPH_COLOR", CStr(rdbColor.Checked), conReg)
        ' Graph geometry goes to the CASE1 keys while tools are shown and to the CASE2 keys
        ' otherwise, so each mode keeps its own position and size; the state of chkShowTools at
        ' save time picks the set.
        If chkShowTools.Checked Then
            SaveFormSettings(Me.Name, "CASE1_GRAPH_LEFT", txtGraphLeft.Text, conReg)
            SaveFormSettings(Me.Name, "CASE1_GRAPH_HEIGHT", txtGraphHeight.Text, conReg)
            SaveFormSettings(Me.Name, "CASE1_GRAPH_WIDTH", txtGraphWidth.Text, conReg)
            SaveFormSettings(Me.Name, "CASE1_GRAPH_PLACEHOLDER_HEIGHT", txtGraphHeightPholder.Text, conReg)
        Else
            SaveFormSettings(Me.Name, "CASE2_GRAPH_LEFT", txtGraphLeft.Text, conReg)
            SaveFormSettings(Me.Name, "CASE2_GRAPH_HEIGHT", txtGraphHeight.Text, conReg)
            SaveFormSettings(Me.Name, "CASE2_GRAPH_WIDTH", txtGraphWidth.Text, conReg)
            SaveFormSettings(Me.Name, "CASE2_GRAPH_PLACEHOLDER_HEIGHT", txtGraphHeightPholder.Text, conReg)
        End If
        SaveFormSettings(Me.Name, "REPORT_NAME", txtReportName.Text, conReg)
        SaveFormSettings(Me.Name, "TRACKBAR_VAL", CStr(trackBar.Value), conReg)
        SaveFormSettings(Me.Name, "SHOW_RANK", CStr(chkShowRank.Checked), conReg)
        SaveFormSettings(Me.Name, "SHOW_PERCENTILE_RANK", CStr(chkShowPercentileRank.Checked), conReg)
        ' Rank type is reduced to one letter: "C" when course-wise rank is selected, and "D" for
        ' any other state.
        If rdbCourseWiseRank.Checked Then
            SaveFormSettings(Me.Name, "RANK_TYPE", "C", conReg)
        Else
            SaveFormSettings(Me.Name, "RANK_TYPE", "D", conReg)
        End If
        SaveFormSettings(Me.Name, "REMARKS_HEIGHT", txtRemarksHeight.Text, conReg)
    End Sub

    ''' <summary>
    ''' Builds a list of terminated students who have no marks so they can be left out, then opens
    ''' the student picker filtered to the chosen division.
    ''' </summary>
    Private Sub showStudents()
        Dim cmd As New OleDbCommand
        Dim strAvoideStudents As String = ""
        Dim whereCondition As String
        Dim dtStudTemp, dtFilteredStud, dtAvoideStud, dtCPStudents As DataTable
        Dim strConditionTerm As String = ""
        Dim strWhereCondition As String = ""
        Dim IsAvioideStudents As Boolean

        ' Left as " 1=1 " so the outer WHERE on the ranking subquery removes no rows.
        whereCondition = " 1=1 "
        ' -99999 marks "nothing selected" in the combos; with no term, the condition " 1=1 " sums
        ' marks over all terms.
        If cboTerm.SelectedValue <> -99999 Then
            strConditionTerm = " TermId=" & CLng(cboTerm.SelectedValue)
        Else
            strConditionTerm = " 1=1 "
        End If

        'Check Avoid Terminated Students (Avoid_Terminated_Studnets) is “TRUE” or “FALSE”

        strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""Avoid_Terminated_Students_without_MarkEntry"") AND ((Params.SValue)=""True""))"
        cmd = New System.Data.OleDb.OleDbCommand(strQry, conReg)
        ' ExecuteScalar returns Nothing when no row matches, so the flag is set only when the
        ' Params row exists with SValue "True".
        If cmd.ExecuteScalar IsNot Nothing Then
            IsAvioideStudents = True
        Else
            IsAvioideStudents = False
        End If

        If IsAvioideStudents = True Then
            dtAvoideStud = New DataTable

            ' Selects terminated students of the whole course, not only the chosen division.
            strQry = " Select Students.AdmissionNo, Students.Name, Students.CourseID, Students.DivisionID, Students.TerminationStatus
                            From Students
                            Where (((Students.CourseID) = " & CLng(cboCourse.SelectedValue) & ") And ((Students.TerminationStatus) = True))"
            dtAvoideStud = getDataTable(strQry, conSchool)
            ' Extra column; a value of 1 marks a student to be hidden from the picker.
            dtAvoideStud.Columns.Add("IsMarkEntry")

            If dtAvoideStud.Rows.Count > 0 Then
                ' Sums TermMark per admission number for the course and term, so any student in
                ' this result has at least one mark row.
                strQry = " SELECT * FROM (SELECT USACourseFinalOverAll.AdmissionNo, Sum(USACourseFinalTerm.TermMark) AS TotalMark  FROM (Students INNER JOIN USACourseFinalOverAll ON Students.AdmissionNo = USACourseFinalOverAll.AdmissionNo) INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId  WHERE CourseId=" & CLng(cboCourse.SelectedValue) & " AND " & strConditionTerm & " " & " GROUP BY USACourseFinalOverAll.AdmissionNo)A Where " & whereCondition & " ORDER BY TotalMark DESC "
                dtCPStudents = getDataTable(strQry, conSchool)

                strAvoideStudents = ""
                dtFilteredStud = New DataTable
                ' Clone copies the columns, IsMarkEntry included, but no rows.
                dtFilteredStud = dtAvoideStud.Clone

                If dtCPStudents.Rows.Count > 0 Then
                    For k As Integer = 0 To dtAvoideStud.Rows.Count - 1
                        dtAvoideStud.Rows(k).Item("IsMarkEntry") = 0
                        ' A terminated student with no mark row gets 1 and is copied; one with
                        ' marks keeps 0 and stays selectable. Example: terminated 101 and 102 with
                        ' only 101 in dtCPStudents leaves just 102 in dtFilteredStud.
                        If (dtCPStudents.Select("AdmissionNo = " & dtAvoideStud.Rows(k).Item("AdmissionNo")).Length = 0) Then
                            dtAvoideStud.Rows(k).Item("IsMarkEntry") = 1
                            dtFilteredStud.ImportRow(dtAvoideStud.Rows(k))
                        End If
                    Next
                Else
                    ' When nobody in the course has marks, every terminated student is hidden.
                    For k As Integer = 0 To dtAvoideStud.Rows.Count - 1
                        dtAvoideStud.Rows(k).Item("IsMarkEntry") = 1
                        dtFilteredStud.ImportRow(dtAvoideStud.Rows(k))
                    Next
                End If

                If dtFilteredStud.Rows.Count > 0 Then
                    For k As Integer = 0 To dtFilteredStud.Rows.Count - 1
                        ' Joins the flagged admission numbers with commas, adding a comma after
                        ' every row except the last. Example: rows 102 and 105 give "102,105".
                        If dtFilteredStud.Rows(k).Item("IsMarkEntry") = 1 Then
                            strAvoideStudents = strAvoideStudents & dtFilteredStud.Rows(k).Item("AdmissionNo").ToString
                            strAvoideStudents = strAvoideStudents & If(k < dtFilteredStud.Rows.Count - 1, ",", String.Empty)
                        End If
                    Next
                End If
            End If
        End If

        With frmSelectPanel1
            ' The picker returns AdmissionNo and shows Name, AdmissionNoActual and ClassNo; the
            ' unused column slots get the literal ''.
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Students"
            .currOrderBy = "ClassNo,Name"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 105
            .currTop = Me.Location.Y + 140
            .currConn = conSchool
            ' Both course and division must be chosen; otherwise "1=2" gives an empty list. The
            ' filter itself uses only DivisionID.
            If cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue <> -99999 Then
                .currWhere = "Students.DivisionID=" & CLng(cboDivision.SelectedValue)
            Else
                .currWhere = "1=2"
            End If

            ' The Not In clause is added only when there are admission numbers to exclude, because
            ' an empty list cannot go inside In ().
            If strAvoideStudents <> "" Then
                .currWhere = .currWhere & " And ((Students.AdmissionNo) Not In (" & strAvoideStudents & ")) "
            End If

            .currFormHW(275, 600)
            .currCapName1 = "Name"
            .currCapName2 = "Admission No."
            .currCapName3 = "Class No."
            .currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            ' The current selection is passed in so the students already chosen appear ticked.
            .currCheck = strSelCont
            .currColNeeded = .currCapName3
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' studId is the comma-separated selection. Several elements produce a count, so "12,15,20"
    ''' shows "3 Students Selected". With one element, strSelCont decides: when it is non-empty the
    ''' name is looked up by admission number, and when it is empty the box is cleared.
    ''' </summary>
    Private Sub loadStudents(ByVal studId As String)
        Dim myArr As Array
        myArr = Split(studId, ",")

        If myArr.Length = 1 Then
            If strSelCont <> String.Empty Then
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= " & CLng(studId)
                cmd = New OleDbCommand(strQry, conSchool)
                txtStudent.Text = cmd.ExecuteScalar
            Else
                txtStudent.Text = ""
            End If
        Else
            txtStudent.Text = myArr.Length & " Students Selected"
        End If
    End Sub

    ''' <summary>
    ''' Opens the picker over the distinct terms that have trial entries for the chosen course's
    ''' subject assessments.
    ''' </summary>
    Private Sub showTerms()

        With frmSelectPanel1

            .LoadSelectDet("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            ' Joins course part, subject, assessment and trial, plus the term and trial masters,
            ' so a term is listed only when some trial row for the course refers to it.
            .currTable = "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId"
            .currOrderBy = "USACourseSubjectTrial.TermId"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 105
            .currTop = Me.Location.Y + 140
            .currConn = conSchool

            ' Without a course, "1=2" gives an empty list.
            If cboCourse.SelectedValue <> -99999 Then
                .currWhere = "USACoursePart.CourseId=" & CLng(cboCourse.SelectedValue)
            Else
                .currWhere = "1=2"
            End If

            .currFormHW(200, 250)
            .currCapName1 = "Term"
            .currColWidth(15, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            ' The current term selection is passed in so it appears ticked.
            .currCheck = strSelTerm
            .currColNeeded = .currCapName1
            .ShowDialog()
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Sets newTabulation only when gAcademicYearDesc is at least gls2019TabulationMethd. It
    ''' becomes True when USATabulationMethod has a row for the chosen course and False when it has
    ''' none; below that year it is left unchanged.
    ''' </summary>
    Private Sub newTabulationUsedCourses()
        If mdlStart.gAcademicYearDesc >= mdlStart.gls2019TabulationMethd Then

            strQry = "SELECT 1 FROM USATabulationMethod WHERE CourseId=" & CLng(cboCourse.SelectedValue)

            cmd = New OleDbCommand(strQry, conSchool)
            If cmd.ExecuteScalar IsNot Nothing Then
                newTabulation = True
            Else
                newTabulation = False
            End If

        End If
    End Sub
#Region "Validations"
    ''' <summary>
    ''' The path is reset to "" first, so a division with no Divisions row leaves it empty.
    ''' File.Exists("") is False, so export then fails whenever the class-teacher signature is
    ''' requested.
    ''' </summary>
    Private Sub getClassTeacherDetails()
        classTeacherSignaturePath = ""

        strQry = "SELECT Divisions.DivisionID, Divisions.ClassTeacher FROM Divisions where DivisionId=" & CLng(cboDivision.SelectedValue)
        dtClassTeacher = getDataTable(strQry, conSchool)
        If dtClassTeacher.Rows.Count > 0 Then
            ' No extension is appended, so the ClassTeacher value must already name the signature
            ' file under the Signature folder.
            classTeacherSignaturePath = gDataPath & "linkedFiles/Staff/Signature/" & dtClassTeacher.Rows(0)("ClassTeacher")
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Checks run in this order: the selections, the files for each ticked image, the fields for
    ''' each element, the co-scholastic term, the graph/tools clash, and the promotion settings. The
    ''' first failure shows uMsgE, usually moves focus to the control, and returns False.
    ''' </summary>
    Private Function isValidExport() As Boolean
        If cboCourse.SelectedValue = -99999 Then
            uMsgE("Select Course")
            cboCourse.Focus()
            Return False
        End If

        If cboDivision.SelectedValue = -99999 Then
            uMsgE("Select Division")
            cboDivision.Focus()
            Return False
        End If

        If cboTerm.SelectedValue = -99999 Then
            uMsgE("Select Term")
            cboTerm.Focus()
            Return False
        End If

        ' In VB, = Nothing on a String is also True for "", so an empty selection is rejected too.
        If strSelCont = Nothing Then
            uMsgE("Select Student")
            btnSelStudents.Focus()
            Return False
        End If

        ' A missing file blocks export only when its box is ticked.
        If chkCBSELogo.Checked And Not System.IO.File.Exists(CbscLogoPath) Then
            uMsgE("CBSE Logo Not Set")
            Return False
        End If

        If chkLogo.Checked And Not System.IO.File.Exists(schoolLogoPath) Then
            uMsgE("School Logo Not Set")
            Return False
        End If

        If chkPrinciSignature.Checked And Not System.IO.File.Exists(signaturePath) Then
            uMsgE("Principal Signature Not Set")
            Return False
        End If

        If chkClassTeacherSignature.Checked And Not System.IO.File.Exists(classTeacherSignaturePath) Then
            uMsgE("Class Teacher Signature Not Set")
            Return False
        End If

        ' Each helper shows its own message and sets focus, so a True result only has to stop the
        ' chain here.
        If CBSELogoNotValid() Then Return False

        If schoolLogoNotValid() Then Return False

        If studentPhotoNotValid() Then Return False

        If graphNotValid() Then Return False

        If chkShowCo_Scholastic_Subjects.Checked = True And cbocoScholasticTerm.SelectedValue = -99999 Then
            uMsgE("Select Co-Scholastic Term")
            cbocoScholasticTerm.Focus()
            Return False
        End If

        ' Graph and co-scholastic tools are not allowed together; the choice must be made before
        ' export.
        If chkShowTools.Checked = True And chkGraph.Checked = True Then
            uMsgE("Select Either 'Graph' or 'Show Tools in Co-Scholastic' Option")
            chkShowTools.Focus()
            Return False
        End If

        ' Called last, so setPromotionSetting runs only after every other check has passed.
        If setPromotionSetting() = False Then
            uMsgE("Course Promotion Settings not done")
            Return False
        End If

        Return True
    End Function

#Region "Valiadation "
    ''' <summary>
    ''' Checks top, left, height and width in that order and stops at the first field that is blank
    ''' or only whitespace. Only presence is checked, not whether the value is a number; False is
    ''' returned when the logo is off.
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
            End If
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same pattern for the school logo, in the order height, width, left, top.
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
            End If
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Requires left, width and height; the placeholder height is not checked here.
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
            End If
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Top and left are always required. Manual mode needs both height and width, while proportion
    ''' mode needs the single txtPhotoHeightWidth field, and the message names height or width
    ''' according to the selected radio button.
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
            End If
            Return False
        End If
        Return False
    End Function
#End Region

    ''' <summary>
    ''' Writes val into one cell and sets its font size, bold, italic, wrapping and vertical
    ''' centring. HAlign True centres the text and False aligns it left.
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, ByVal fontSize As Integer, ByVal HAlign As Boolean, ByVal val As String, ByVal wrap As Boolean, ByVal rgbColors As String, Optional ByVal italics As Boolean = False)
        'Set Cell Alignment and Value
        Dim xlCells As Microsoft.Office.Interop.Excel.Range

        ' Cells takes the row and column passed as strings.
        xlCells = xlsheet.Cells(rowNum, colNum)
        If merge = True Then xlCells.Merge()
        If bold = True Then xlCells.Font.Bold = True
        If italics = True Then xlCells.Font.Italic = True
        xlCells.Font.Size = fontSize
        Select Case HAlign
            Case True
                xlCells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Case False
                xlCells.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        End Select
        xlCells.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        xlCells.Value = val
        If wrap = True Then xlCells.WrapText = True
        ' rgbColors is "r,g,b", for example "255,230,153", which becomes RGB(255,230,153) for the
        ' fill; "" leaves the fill unchanged. A string with fewer than three parts throws
        ' IndexOutOfRangeException.
        If rgbColors <> "" Then
            Dim resColor() As String = Split(rgbColors, ",")
            xlCells.Interior.Color = RGB(resColor(0), resColor(1), resColor(2))
        End If

        ' Drops the reference to the Excel Range once formatting is done.
        xlCells = Nothing
    End Sub

End Class
