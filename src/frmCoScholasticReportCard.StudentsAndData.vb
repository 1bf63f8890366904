' Loads the data behind a co-scholastic report card and stores this form's print options.
' saveFormValues writes each option control to stored settings under the form's name. showStudents
' and showTerms set up the shared frmSelectPanel1 picker and hand it the current strSelCont or
' strSelTerm. loadStudents shows the chosen admission numbers in txtStudent. The get methods build
' OleDb SQL from cboCourse, cboDivision, cbocoScholasticTerm (its SelectedValue and its Tag list)
' and strSelCont, and fill form-level DataTables through getDataTable on conSchool, so those
' selections must be set before any query runs.
Imports Microsoft.Reporting.WinForms

Imports System.Data.OleDb

Partial Public Class frmCoScholasticReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call stores one key under Me.Name through conReg. Check boxes and radio buttons are
    ''' saved as Booleans, and text boxes as their raw text with no numeric check. The key strings
    ''' are the only link to whatever reads these settings back, so they must not change, odd
    ''' spellings included.
    ''' </summary>
    Private Sub saveFormValues()
        SaveFormSettings(Me.Name, "CO_CHOLASTIC_TERM", cbocoScholasticTerm.SelectedValue, conReg, Nothing)
        SaveFormSettings(Me.Name, "SCHOOL_NAME", chkSchoolName.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_ADDRESS", chkAddress.Checked, conReg, Nothing)
        If chkA4.Checked = True Then
            SaveFormSettings(Me.Name, "PAPERSIZE_A4", True, conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "PAPERSIZE_A4", False, conReg, Nothing)
        End If
        SaveFormSettings(Me.Name, "SHOW_FILL_COLOR", chkShowFillColor.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "SHOW_BORDER", chkShowBorder.Checked, conReg, Nothing)

        ' An empty placeholder box is stored as 0 instead of blank text, so this key holds a
        ' number whenever the box is empty.
        If txtLogoPlaceHolder.Text = "" Then
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", 0, conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "LOGO_HEIGHT_PLACEHOLDER", txtLogoPlaceHolder.Text, conReg, Nothing)
        End If

        SaveFormSettings(Me.Name, "PRINCIPAL_SIGN", chkPrinciSignature.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "CLASS_TEACHER_SIGN", chkClassTeacherSignature.Checked, conReg, Nothing)

        SaveFormSettings(Me.Name, "SHOW_TOOLS", chkShowTools.Checked, conReg, Nothing)

        SaveFormSettings(Me.Name, "CBSE_LOGO", chkCBSELogo.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "CBSE_LOGO_TOP", txtCbseLogoTop.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "CBSE_LOGO_LEFT", txtCbseLogoLeft.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "CBSE_LOGO_HEIGHT", txtCbseLogoHeight.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "CBSE_LOGO_WIDTH", txtCbseLogoWidth.Text, conReg, Nothing)

        SaveFormSettings(Me.Name, "STUDENT_PHOTO", chkStudentPhoto.Checked, conReg, Nothing)
        ' The two sizing radio buttons are stored as separate Booleans rather than as one choice,
        ' so both keys are needed to restore which option was selected.
        SaveFormSettings(Me.Name, "MANUAL_H_W", rdbManualHW.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "AS_PER_PROPORTION", rdbAsPerProportion.Checked, conReg, Nothing)
        SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT", txtPhotoHeight.Text, conReg, Nothing)
        SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH", txtPhotoWidth.Text, conReg, Nothing)
        ' The proportion direction (height or width) and its single size value in
        ' txtPhotoHeightWidth are stored next to the manual height and width, so both sizing modes
        ' keep their values whichever one is active.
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

        SaveFormSettings(Me.Name, "REPORT_NAME", txtReportName.Text, conReg, Nothing)

        ' Stores the track bar's integer position, not text.
        SaveFormSettings(Me.Name, "TRACKBAR_VAL", trackBar.Value, conReg, Nothing)


    End Sub
    ''' <summary>
    ''' Sets up the shared picker for students. LoadSelectDet receives four real columns followed by
    ''' seven literal '' fillers, and currCols = 4 matches that count. Only the first three column
    ''' widths are non-zero, and they line up with the three captions set below.
    ''' </summary>
    Private Sub showStudents()

        With frmSelectPanel1
            .LoadSelectDet("AdmissionNo", "Name", "AdmissionNoActual", "ClassNo", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "Students"
            .currOrderBy = "ClassNo,Name"
            .IsExtendedSearch = True
            ' Places the dialog relative to this form. For example, a form at (200,100) opens the
            ' picker at (305,240).
            .currLeft = Me.Location.X + 105
            .currTop = Me.Location.Y + 140
            .currConn = conSchool
            ' Chooses the filter. If a course is chosen and the division is -99999, the picker
            ' lists the whole course. If both are chosen, it lists only that division. If the
            ' course is -99999, "1=2" is never true, so the picker lists no students.
            If cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue = -99999 Then
                .currWhere = "Students.CourseID=" & cboCourse.SelectedValue
            ElseIf cboCourse.SelectedValue <> -99999 And cboDivision.SelectedValue <> -99999 Then
                .currWhere = "Students.DivisionID=" & cboDivision.SelectedValue
            Else
                .currWhere = "1=2"
            End If
            .currFormHW(275, 600)
            .currCapName1 = "Name"
            .currCapName2 = "Admission No."
            .currCapName3 = "Class No."
            .currColWidth(15, 17, 8, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 4
            ' Passes the current selection string to the picker along with Class No. as the needed
            ' column.
            .currCheck = strSelCont
            .currColNeeded = .currCapName3
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' Splits the comma list of admission numbers. One item looks up that student's name, and more
    ''' than one shows a count: "12,15,20" gives "3 Students Selected". Split of an empty string
    ''' still returns one element, so no selection also takes the single-item branch. That branch
    ''' tests strSelCont, not studId, to decide whether to clear the box.
    ''' </summary>
    Private Sub loadStudents(studId As String)
        Dim arr() As String
            arr = Split(studId, ",")
        If arr.Length = 1 Then
            If strSelCont <> String.Empty Then
                strQry = "SELECT Name FROM Students WHERE AdmissionNo= " & studId
                cmd = New OleDbCommand(strQry, conSchool)
                ' ExecuteScalar needs conSchool to be open already. It returns the Name column of
                ' the first matching row.
                txtStudent.Text = cmd.ExecuteScalar
            Else
                txtStudent.Text = ""
            End If
        Else
            txtStudent.Text = arr.Length & " Students Selected"
        End If


    End Sub
    ''' <summary>
    ''' Lists each distinct term that has at least one trial set up for a subject of the chosen
    ''' course, following the join chain from course part through subject and assessment to trial.
    ''' With the course at -99999, "1=2" gives an empty list. One column, one caption and one width
    ''' are used.
    ''' </summary>
    Private Sub showTerms()

        With frmSelectPanel1
            .LoadSelectDet("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currTable = "USATrialMaster INNER JOIN (USATermMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId"
            .currOrderBy = "USACourseSubjectTrial.TermId"
            .IsExtendedSearch = True
            .currLeft = Me.Location.X + 105
            .currTop = Me.Location.Y + 140
            .currConn = conSchool
            If cboCourse.SelectedValue <> -99999 Then
                .currWhere = "USACoursePart.CourseId=" & cboCourse.SelectedValue
            Else
                .currWhere = "1=2"
            End If
            .currFormHW(200, 250)

            .currCapName1 = "Term"
            .currColWidth(15, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .currCheck = strSelTerm
            .currColNeeded = .currCapName1
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' Loads student details first and then the co-scholastic grade scale. Both use strSelCont and
    ''' cboCourse as they stand at call time.
    ''' </summary>
    Private Sub getData()
        getStudentDetails()
        getGradeType_Co_scholastic()
    End Sub
    ''' <summary>
    ''' Student rows come from Students joined to Divisions, Relations and the table expression in
    ''' dbStudentstr, aliased reg, which supplies DOB. These are all inner joins, so a student
    ''' without a matching division, relation or reg row is left out. strSelCont must hold at least
    ''' one admission number for the IN list to be valid.
    ''' </summary>
    Private Sub getStudentDetails()
        strQry = "SELECT Students.AdmissionNo, Students.Name,Students.RegNo, Students.AdmissionNoActual, Students.ClassNo, Students.DivisionID, Divisions.Description as Class, Students.GName, Students.GRelationID, Relations.Description as Relation,reg.DOB FROM
                  (((Students INNER JOIN Divisions ON Divisions.DivisionId=Students.DivisionID)
                  INNER JOIN Relations ON Relations.RelationID = Students.GRelationID)
                  INNER JOIN  (SELECT *  FROM " & dbStudentstr & " ) AS reg ON Students.AdmissionNo= reg.AdmissionNo) WHERE Students.AdmissionNo IN(" & strSelCont & ") ORDER BY Students.ClassNo,Students.Name"
        dtStudentPersonalDetails = getDataTable(strQry, conSchool, Nothing)

    End Sub
    Private Sub getGradeType_Co_scholastic()
        ' A fresh empty table is created up front so that the row-count test below still works
        ' when no grade type is found.
        dtGradeDetails_Co_Scholastic = New DataTable
        ' Finds the grade type from the first term (gcnstTerm1Id) and part gcnstPart2Id of the
        ' chosen course only, whatever term is selected on the form.
        strQry = " SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, USACoursePart.PartId, USACourseSubjectTrial.TrialId " & _
                 " FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                 " INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " & _
                 " WHERE (((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart2Id & "));"
        dtGradeType_Co_scholastic = getDataTable(strQry, conSchool, Nothing)
        ' DISTINCT can still return several rows, one per trial, but only the first row's
        ' GradeTypeId is used to load the grade scale.
        If dtGradeType_Co_scholastic.Rows.Count > 0 Then
            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId,GradePoint 
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType_Co_scholastic.Rows(0)("GradeTypeId")
            dtGradeDetails_Co_Scholastic = getDataTable(strQry, conSchool, Nothing)
        End If
        ' Builds the legend text. For grades A/4 and B/3 the result is "Co-Scholastic :-A : 4, B :
        ' 3", with no space after ":-". If no grade rows exist, the text stays "Co-Scholastic :-".
        gradeValue_Co_Scholastic = "Co-Scholastic :-"

        If dtGradeDetails_Co_Scholastic.Rows.Count > 0 Then
            For iCnt As Integer = 0 To dtGradeDetails_Co_Scholastic.Rows.Count - 1
                gradeValue_Co_Scholastic += dtGradeDetails_Co_Scholastic.Rows(iCnt)("GradeName") & " : " & dtGradeDetails_Co_Scholastic.Rows(iCnt)("GradePoint")
                ' The separator is left out after the last grade, so the text never ends with a
                ' comma.
                If iCnt <> dtGradeDetails_Co_Scholastic.Rows.Count - 1 Then
                    gradeValue_Co_Scholastic += ", "
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads part gcnstPart2Id subjects of the course that are marked ReportCardSubject = 'Y',
    ''' ordered by SlOrder and then name. A term value of -9998 or -9999 falls back to gcnstTerm1Id.
    ''' Otherwise the selected term is used.
    ''' </summary>
    Private Sub getPart2Subjects()
        Dim whereString As String
        If cbocoScholasticTerm.SelectedValue = -9998 Or cbocoScholasticTerm.SelectedValue = -9999 Then
            ' The trailing "))" closes the group opened by "(((" after WHERE, so the parentheses
            ' in whereString must stay balanced against the main query.
            whereString = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "
        Else
            whereString = "((USACourseSubjectTrial.TermId)=" & cbocoScholasticTerm.SelectedValue & ")) "
        End If

        strQry = " SELECT USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " & _
                 " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " & _
                 " INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & _
                 " ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " & _
                 " ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                 " INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                 " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") " & _
                 " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACourseSubject.ReportCardSubject)='Y') And " & whereString & " ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
        dtPart2Subjects = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Unlike the subject queries, this one filters terms with the comma list in
    ''' cbocoScholasticTerm.Tag, so one call returns marks for every listed term, ordered by TermId.
    ''' Rows are limited to the chosen division, the selected students and part gcnstPart2Id.
    ''' </summary>
    Private Sub getPart2TrialMarks()

        strQry = " SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, " & _
                 " USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, " & _
                 " USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, " & _
                 " USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, " & _
                 " USATermMaster.TermName, USACourseSubjectTrial.MaxMark, USAGradeMaster.GradeName AS OverAllGrade, USACourseSubject.SlOrder " & _
                 " FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN (USACoursePart " & _
                 " INNER JOIN (((((USATrialMarkEntry INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = " & _
                 " USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) " & _
                 " INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) " & _
                 " INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = " & _
                 " USACourseSubjectTrial.CourseSubjectTrialId) INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = " & _
                 " USACourseSubject.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                 " ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId) " & _
                 " ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId " & _
                 " WHERE (((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") And ((USACourseSubjectTrial.TermId) in (" & cbocoScholasticTerm.Tag & "))" & _
                 " And " & " ((USATrialMarkEntryDet.AdmissionNo)in(" & strSelCont & "))" & _
                 " And ((USACoursePart.PartId)=" & gcnstPart2Id & ")) order by USACourseSubjectTrial.TermId"
        dtPart2TrialMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Loads the tools configured for part gcnstPart2Id trials of the course, with their
    ''' ShowToolInReportCard flag, ordered by ToolOrder and then ToolName.
    ''' </summary>
    Private Sub getPart2Tools()
        Dim whereString As String
        ' The Tag is split to count its term ids. "3,4" gives two items, so the query falls back
        ' to gcnstTerm1Id, and so does a SelectedValue of -9999. A single id in the Tag is placed
        ' directly into the query as the term.
        If Split(cbocoScholasticTerm.Tag, ",").Length > 1 Or cbocoScholasticTerm.SelectedValue = -9999 Then
            whereString = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"
        Else
            whereString = "((USACourseSubjectTrial.TermId)=" & cbocoScholasticTerm.Tag & "))"
        End If

        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId, " & _
                 " USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName, " & _
                 " USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster " & _
                 " INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " & _
                 " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " & _
                 " USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                 " USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = " & _
                 " USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = " & _
                 " USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId " & _
                 " WHERE (((USACoursePart.PartId)=" & gcnstPart2Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & whereString & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"

        dtPart2Tools = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Returns one row per student trial entry and tool mark. The overall grade comes from
    ''' USAGradeMaster, and the tool grade comes from a second copy aliased USAGradeMaster_1. The
    ''' overall grade is an inner join, so entries with no matching GradeId are dropped. The tool
    ''' side is outer-joined, so an entry with no tool marks still appears with a null ToolId and
    ''' ToolGrade. TermId is selected twice.
    ''' </summary>
    Private Sub getPart2ToolMarks()
        ' Uses the same filters as getPart2TrialMarks: the selected students, every term in
        ' cbocoScholasticTerm.Tag, the chosen division and part gcnstPart2Id.
        strQry = " Select USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrial.TermId," & _
                 " USATrialMarkEntryDet.TrialEntryDetId, USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubject.SubjectId, USACourseSubjectTrial.TrialId, " & _
                 " USAGradeMaster.GradeName As OverAllGrade, USACourseSubjectTrialTool.ToolId, USAGradeMaster_1.GradeName As ToolGrade ,USACourseSubjectTrial.TermId " & _
                 " FROM ((((USACoursePart INNER JOIN USACourseSubject On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                 " INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                 " INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry On USACourseSubjectTrial.CourseSubjectTrialId = " & _
                 " USATrialMarkEntry.CourseSubjectTrialId) On (USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                 " USACourseSubjectTrial.CourseSubjectAssessmentId) And (USACourseSubject.CourseSubjectId = " & _
                 " USATrialMarkEntry.CourseSubjectId)) INNER JOIN USATrialEntryBy On USATrialMarkEntry.TrialEntryId = " & _
                 " USATrialEntryBy.TrialEntryId) INNER JOIN ((USAGradeMaster INNER JOIN USATrialMarkEntryDet On USAGradeMaster.GradeId = " & _
                 " USATrialMarkEntryDet.GradeId) LEFT JOIN (USACourseSubjectTrialTool RIGHT JOIN (USAToolMarkEntryDet " & _
                 " LEFT JOIN USAGradeMaster As USAGradeMaster_1 On USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId) On " & _
                 " USACourseSubjectTrialTool.CourseSubjectTrialToolId = USAToolMarkEntryDet.CourseSubjectTrialToolId) On " & _
                 " USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) On USATrialMarkEntry.TrialEntryId = " & _
                 " USATrialMarkEntryDet.TrialEntryId WHERE (((USATrialMarkEntryDet.AdmissionNo) In (" & strSelCont & ")) And ((USACourseSubjectTrial.TermId) In (" & cbocoScholasticTerm.Tag & "))" & _
                 " And ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") And ((USACoursePart.PartId)=" & gcnstPart2Id & "));"

        dtPart2ToolMarks = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Works the same way as getPart2Subjects, with the same term fallback and parenthesis
    ''' balancing, but selects part gcnstPart3Id.
    ''' </summary>
    Private Sub getPart3Subjects()
        Dim whereString As String
        If cbocoScholasticTerm.SelectedValue = -9998 Or cbocoScholasticTerm.SelectedValue = -9999 Then
            whereString = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & ")) "
        Else
            whereString = "((USACourseSubjectTrial.TermId)=" & cbocoScholasticTerm.SelectedValue & "))"
        End If

        strQry = " Select USACourseSubjectTrial.TrialId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, " & _
                 " USASubjectMaster.ShortName FROM ((USACoursePart INNER JOIN (USASubjectMaster " & _
                 " INNER JOIN USACourseSubject On USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & _
                 " On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " & _
                 " On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                 " INNER JOIN USACourseSubjectTrial On USACourseSubjectAssessment.CourseSubjectAssessmentId = " & _
                 " USACourseSubjectTrial.CourseSubjectAssessmentId WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") " & _
                 " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACourseSubject.ReportCardSubject)='Y') And " & whereString & " ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "

        ' The result replaces dtPart3Subjects on every call, ordered by SlOrder and then subject
        ' name.
        dtPart3Subjects = getDataTable(strQry, conSchool, Nothing)

    End Sub


End Class
