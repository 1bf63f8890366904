' Checks a trial report card export request and loads the data the export needs. isValidExport
' walks the form's selections and layout inputs in a fixed order and stops at the first problem,
' showing a message and usually moving focus to the control at fault. The *NotValid helpers each
' return True on failure after showing their own message. The get* routines build SQL from the
' course, division and term selections and the selected assessment and student lists, and fill
' class-level DataTable fields; getGrade relies on dtGradeDetails, which getGradeType fills. Two
' small helpers set Excel column widths and row heights from a starting index.
Imports System.IO
Imports Microsoft.Office.Interop
Imports eSSOnline.Common

Partial Public Class frmTrialReportCard
    Inherits Form

    ''' <summary>
    ''' Returns True only when every check passes. The ElseIf chain stops at the first failure, so
    ''' the user sees exactly one message per call, and setPromotionSetting runs only after all
    ''' earlier checks have succeeded.
    ''' </summary>
    Private Function isValidExport() As Boolean
        ' A combo value of -99999 is treated as no selection, here and for division and term
        ' below.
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
        ElseIf strSelAssessment = Nothing Then
            uMsgE("Select Assessment")
            btnSelAssessment.Focus()
            Return False
        ElseIf strSelCont = Nothing Then
            uMsgE("Select Student")
            btnSelStudents.Focus()
            Return False
        ElseIf chkCBSELogo.Checked And Not File.Exists(CbscLogoPath) Then
            uMsgE("CBSE Logo Not found")
            Return False
        ElseIf chkLogo.Checked And Not File.Exists(schoolLogoPath) Then
            uMsgE("School Logo Not found")
            Return False
        ElseIf chkPrinciSignature.Checked And Not File.Exists(signaturePath) Then
            uMsgE("Principal Signature Not found")
            Return False
        ElseIf chkClassTeacherSignature.Checked And Not File.Exists(classTeacherSignaturePath) Then
            uMsgE("Class Teacher Signature Not found")
            Return False

        ElseIf CBSELogoNotValid() Then
            Return False

        ElseIf schoolLogoNotValid() Then
            Return False

        ElseIf studentPhotoNotValid() Then
            Return False

        ElseIf graphNotValid() Then
            Return False


        ElseIf assCountNotValid() Then
            Return False

        ElseIf Not setPromotionSetting() Then
            uMsgE("Course Promotion Settings not done")
            Return False

        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Caps the number of assessments by layout. Worked example: 6 assessments fail when both
    ''' actual and converted marks are shown without grade-only, because the limit is 5. The same 6
    ''' pass with a single mark kind, where the limit is 7. With grade-only ticked the limit is 8
    ''' whichever radio button is set, since the first two branches need the box clear.
    ''' </summary>
    Private Function assCountNotValid() As Boolean
        If assessmentCount > 5 And rdbBothActualAnConverted.Checked And chkShowOnlyGrade.Checked = False Then
            uMsgE("Assessment count exceeded the Paper Size")
            btnSelAssessment.Focus()
            Return True

        ElseIf assessmentCount > 7 And Not rdbBothActualAnConverted.Checked And chkShowOnlyGrade.Checked = False Then
            uMsgE("Assessment count exceeded the Paper Size")
            btnSelAssessment.Focus()
            Return True

        ElseIf assessmentCount > 8 And chkShowOnlyGrade.Checked = True Then
            uMsgE("Assessment count exceeded the Paper Size")
            btnSelAssessment.Focus()
            Return True

        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' When the logo is ticked, the first blank box in the order top, left, height, width gets the
    ''' message and focus. An unticked box always passes. Only blankness is tested, not whether the
    ''' text is numeric.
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
    ''' Same pattern as the CBSE check, but the boxes are tested in the order height, width, left,
    ''' top.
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
    ''' When the graph is ticked, left, width, height and placeholder height must all be filled,
    ''' tested in that order.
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

            ElseIf String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                uMsgE("Enter Graph Height of Placeholder")
                txtGraphHeightPholder.Focus()
                Return True

            Else
                Return False
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Top and left are required whenever the photo is ticked. Manual sizing needs both height and
    ''' width. Proportional sizing needs only the shared txtPhotoHeightWidth box, and the message
    ''' names height or width according to which radio button is set.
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

            ElseIf rdbManualHW.Checked And
            String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeight.Focus()
                Return True

            ElseIf rdbManualHW.Checked And
                String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                uMsgE("Enter Student Photo Width")
                txtPhotoWidth.Focus()
                Return True

            ElseIf rdbAsPerProportion.Checked And rdbStudentPhotoHeight.Checked And
                String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeightWidth.Focus()
                Return True

            ElseIf rdbAsPerProportion.Checked And rdbStudentPhotoWidth.Checked And
                String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) Then
                uMsgE("Enter Student Photo Width")
                txtPhotoHeightWidth.Focus()
                Return True

            Else
                Return False
            End If

        End If
        Return False
    End Function
    ''' <summary>
    ''' Sets consecutive column widths starting at FirstCol, using Excel's 1-based column numbers.
    ''' Worked example: FirstCol 3 with widths 10, 12 and 8 sets columns 3, 4 and 5. A FirstCol of 0
    ''' or less does nothing. An empty widths list gives a loop from FirstCol to FirstCol-1, which
    ''' never runs.
    ''' </summary>
    Private Sub xlSetColumnWidth(ByVal xlsheet As Excel.Worksheet, ByVal FirstCol As Integer, ByVal ParamArray widths As Double())
        ' Performance enhanced function for setting column-width
        ' Takes optional amount of column-widths
        Dim index As Integer = FirstCol
        If FirstCol > 0 Then
            With xlsheet
                Dim pointer As Integer = 0
                ' pointer walks the widths array in step with index, so widths(0) goes to column
                ' FirstCol.
                For index = FirstCol To FirstCol + widths.Count() - 1
                    .Columns(index).ColumnWidth = widths(pointer)
                    pointer += 1
                Next
            End With
        End If

    End Sub
    ''' <summary>
    ''' Works like xlSetColumnWidth but for rows. FirstCol is used as the first row number, and the
    ''' heights go to consecutive rows from there.
    ''' </summary>
    Private Sub xlSetRowHeight(ByVal xlsheet As Excel.Worksheet, ByVal FirstCol As Integer, ByVal ParamArray heights As Decimal())
        ' Performance enhanced function for setting row-height
        ' Takes optional amount of row-heights
        Dim index As Integer = FirstCol
        If FirstCol > 0 Then
            With xlsheet
                Dim pointer As Integer = 0
                For index = FirstCol To FirstCol + heights.Count() - 1
                    .Rows(index).RowHeight = heights(pointer)
                    pointer += 1
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' The inner joins drop any selected student who lacks a matching division, relation or row in
    ''' the source named by dbStudentstr. Results are sorted by ClassNo, then Name.
    ''' </summary>
    Private Sub getStudentDetails()
        ' dbStudentstr is inserted as the body of the derived table reg, so it must be text that
        ' is valid after SELECT * FROM.
        strQry = "SELECT Students.AdmissionNo, Students.Name, Students.AdmissionNoActual, Students.ClassNo, Students.DivisionID, Divisions.Description as Class, Students.GName, Students.GRelationID, Relations.Description as Relation,reg.DOB,reg.MotherName,FatherName FROM
                  (((Students INNER JOIN Divisions ON Divisions.DivisionId=Students.DivisionID)
                  INNER JOIN Relations ON Relations.RelationID = Students.GRelationID)
                  INNER JOIN  (SELECT *  FROM " & dbStudentstr & " ) AS reg ON Students.AdmissionNo= reg.AdmissionNo) WHERE Students.AdmissionNo IN(" & strSelCont & ") ORDER BY Students.ClassNo,Students.Name"
        dtStudentPersonalDetails = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Despite the name, this fetches rows, not a count. It returns the distinct term, trial, max
    ''' mark and subject combinations whose assessment has ConsiderPromotion 'Y', limited to part
    ''' gcnstPart1Id of the chosen course and term.
    ''' </summary>
    Private Sub getCourseWiseAssessmentCount()
        Dim strValue As String = "SELECT DISTINCT USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.MaxMark, 
                    USACourseSubjectAssessment.ConsiderPromotion, USACourseSubject.SubjectId, USASubjectMaster.SubjectName,USACourseSubject.CourseSubjectId
                    FROM USATrialMaster INNER JOIN (USATermMaster INNER JOIN (USASubjectMaster INNER JOIN 
                    (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                    INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = 
                    USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON USATermMaster.TermId =
                    USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                    WHERE (((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId) In (" & strSelAssessment & ")) AND 
                    ((USACourseSubjectAssessment.ConsiderPromotion)='Y') AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "));"
        dtCoursesWiseAss = getDataTable(strValue, conSchool, Nothing)
    End Sub

    ''' <summary>
    ''' Loads the mark rows of every selected student for the selected division, term and
    ''' assessments, ordered by the subject's SlOrder.
    ''' </summary>
    Private Sub getStudMarkDetails()

        ' The LEFT JOIN to USAGradeMaster keeps marks that have no matching grade and leaves their
        ' GradeName null. The GROUP BY over every selected column, together with DISTINCT,
        ' collapses identical rows.
        strQry = "SELECT DISTINCT USASubjectMaster.SubjectName, USATrialMaster.TrialName,USACourseSubjectAssessment.ConsiderPromotion,USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, USATermMaster.TermName, USACourseSubjectTrial.MaxMark, USAGradeMaster.GradeName, USACourseSubject.SlOrder
                    FROM (USATrialMaster INNER JOIN (((USATermMaster INNER JOIN (USASubjectMaster INNER JOIN ((USATrialMarkEntry INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) ON (USATermMaster.TermId = USATrialMarkEntry.TermId) AND (USATermMaster.TermId = USACourseSubjectTrial.TermId)) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN (USATrialMarkEntryDet LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectAssessment ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId)
                    WHERE (((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId) In (" & strSelAssessment & ")) AND ((USATrialMarkEntryDet.AdmissionNo) In (" & strSelCont & ")))
                    GROUP BY USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, USATrialMaster.TrialName, USATermMaster.TermName, USACourseSubjectTrial.MaxMark, USAGradeMaster.GradeName, USACourseSubject.SlOrder, USACourseSubjectAssessment.ConsiderPromotion
                    ORDER BY USACourseSubject.SlOrder;"
        dtStudentMarkDetails = getDataTable(strQry, conSchool, Nothing)

        ' noData reflects only this query. It is True when none of the selected students has marks
        ' in the chosen division, term and assessments.
        If dtStudentMarkDetails.Rows.Count > 0 Then
            noData = False
        Else
            noData = True
        End If
    End Sub
    ''' <summary>
    ''' Splits the selected assessments into those counted for promotion and those not, by
    ''' ConsiderPromotion 'Y' or 'N'. Each list is ordered by TrialOrder.
    ''' </summary>
    Private Sub getAssessments()


        ' TrialOrder is part of the DISTINCT row, so a trial given different orders under
        ' different subjects appears once per order.
        strQry = "Select DISTINCT USATrialMaster.TrialId, TrialName, ConsiderPromotion,USACourseSubjectTrial.TrialOrder FROM((( USATrialMaster
                  INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId)
                  INNER JOIN USACourseSubjectAssessment ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)
                  INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                  INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId
                  WHERE USATrialMaster.TrialId IN(" & strSelAssessment & ") AND ConsiderPromotion='Y' AND CourseId=" & cboCourse.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " ORDER BY USACourseSubjectTrial.TrialOrder"
        dtPromotedAssessments = getDataTable(strQry, conSchool, Nothing)

        strQry = "SELECT DISTINCT USATrialMaster.TrialId,TrialName,ConsiderPromotion,USACourseSubjectTrial.TrialOrder FROM((( USATrialMaster
                  INNER JOIN USACourseSubjectTrial ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId)
                  INNER JOIN USACourseSubjectAssessment ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId)
                  INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)
                  INNER JOIN USACoursePart ON USACourseSubject.CoursePartId=USACoursePart.CoursePartId
                  WHERE USATrialMaster.TrialId IN(" & strSelAssessment & ") AND ConsiderPromotion='N' AND CourseId=" & cboCourse.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " ORDER BY USACourseSubjectTrial.TrialOrder"
        dtNotPromotedAssessments = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' A student with several optional subjects in the chosen course gets one row for each. No term
    ''' or assessment filter is applied.
    ''' </summary>
    Private Sub getStudOptionSubject()

        strQry = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId,USASubjectMaster.SubjectId
                  FROM (USACoursePart INNER JOIN (USAStudentOptions INNER JOIN USACourseSubject ON USAStudentOptions.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubjectMaster ON USAStudentOptions.SubjectId = USASubjectMaster.SubjectId 
                  WHERE  USACoursePart.CourseId= " & cboCourse.SelectedValue & " AND USAStudentOptions.AdmissionNo IN (" & strSelCont & ")"
        dtStudentOptionDetails = getDataTable(strQry, conSchool, Nothing)
    End Sub
    ''' <summary>
    ''' Finds the grade type for the chosen course, term and assessments within part gcnstPart1Id,
    ''' then loads that type's percentage bands for getGrade.
    ''' </summary>
    Private Sub getGradeType()
        strQry = "SELECT DISTINCT USACourseSubjectTrial.TermId, USACoursePart.CourseId, USACoursePart.GradeTypeId, USACoursePart.PartId, USACourseSubjectTrial.TrialId
                  FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
                  WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACourseSubjectTrial.TrialId in(" & strSelAssessment & ") AND USACoursePart.PartId=" & gcnstPart1Id & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue
        dtGradeType = getDataTable(strQry, conSchool, Nothing)

        ' Only the first row's GradeTypeId is used. When no row matches, dtGradeDetails keeps
        ' whatever it held before.
        If dtGradeType.Rows.Count > 0 Then
            strQry = "SELECT USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage, USAGradeMaster.GradeName, USAGradeMaster.GradeTypeId
                      FROM USAGradeMaster where USAGradeMaster.GradeTypeId=" & dtGradeType.Rows(0)("GradeTypeId")
            dtGradeDetails = getDataTable(strQry, conSchool, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Builds the maximum and average MarkInPer per subject for the chosen division, term and
    ''' assessments, as a UNION ALL of two halves.
    ''' </summary>
    Private Sub getGraphValues()

        ' The first half covers entries whose USATrialEntryBy.SubjectId is null and puts -1 in
        ' SUBJECTID. The second half covers entries that have a SubjectId, joined through
        ' USAStudentOptions on admission number, subject and course subject, and carries that
        ' SubjectId.
        strQry = "SELECT USATrialMarkEntry.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, Max(USATrialMarkEntryDet.MarkInPer) AS MaxOfMarkInPer, Avg(USATrialMarkEntryDet.MarkInPer) AS AvgOfMarkInPer, -1 AS SUBJECTID
                    FROM ((USASubjectMaster INNER JOIN ((USATrialMarkEntry INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId
                    WHERE (((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)in(" & strSelAssessment & ")))
                    GROUP BY USATrialMarkEntry.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USATrialEntryBy.SubjectId
                    HAVING (((USATrialEntryBy.SubjectId) Is Null))
                    UNION ALL
                    SELECT USATrialMarkEntry.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, Max(USATrialMarkEntryDet.MarkInPer) AS MaxOfMarkInPer, Avg(USATrialMarkEntryDet.MarkInPer) AS AvgOfMarkInPer, USAStudentOptions.SubjectId
                    FROM (((USATrialMarkEntry INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) INNER JOIN (USATrialEntryBy INNER JOIN (USATrialMarkEntryDet INNER JOIN USAStudentOptions ON USATrialMarkEntryDet.AdmissionNo = USAStudentOptions.AdmissionNo) ON USATrialEntryBy.SubjectId = USAStudentOptions.SubjectId) ON (USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) AND (USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) AND (USATrialMarkEntry.CourseSubjectId = USAStudentOptions.CourseSubjectId)) INNER JOIN USASubjectMaster ON USATrialEntryBy.SubjectId = USASubjectMaster.SubjectId
                    WHERE (((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)in(" & strSelAssessment & ")))
                    GROUP BY USATrialMarkEntry.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USAStudentOptions.SubjectId, USATrialEntryBy.SubjectId
                    HAVING (((USATrialEntryBy.SubjectId) Is Not Null))"
        dtGraphValues = getDataTable(strQry, conSchool, Nothing)

    End Sub
    ''' <summary>
    ''' Rounds with ourRound, then picks the band whose range contains the result. Worked example:
    ''' with a band of MinPercentage 80 and MaxPercentage 89, an input that rounds to 85 returns
    ''' that band's GradeName. If no band covers the value, foundGrade is empty and indexing it
    ''' throws.
    ''' </summary>
    Private Function getGrade(percentage As Decimal) As String
        Dim markInPer As Decimal = ourRound(percentage)
        ' When bands overlap, the first matching row in table order wins.
        Dim foundGrade() As DataRow = dtGradeDetails.Select("MinPercentage<=" & markInPer & " AND MaxPercentage>=" & markInPer)
        Return foundGrade(0)("GradeName")
    End Function
    ''' <summary>
    ''' Columns added by name alone are typed as String. Calling this twice on the same table
    ''' throws, because the column names already exist.
    ''' </summary>
    Private Sub getDtGraph()
        dtGraph.Columns.Add("SubjectName")
        dtGraph.Columns.Add("MarkInPer")
        dtGraph.Columns.Add("MaxPer")
        dtGraph.Columns.Add("AvgPer")
    End Sub
End Class
