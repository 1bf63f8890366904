' Charts each student's marks for one chosen course, division, term and subject in a report
' viewer. The combo boxes load in a cascade: the course decides what the division, term, subject
' and assessment lists contain, and the term and subject narrow the assessment list further. Three
' mode radio buttons choose where the marks come from (one assessment trial, a periodic assessment
' group, or term-final totals), which changes both the assessment list and the query viewGraph
' runs. On View, isValidView must pass before viewGraph queries conSchool and hands the table and
' a parameter hashtable to ViewRpt, and most input changes hide the viewer so an old chart is not
' left beside new selections.
Imports Microsoft.Reporting.WinForms

Public Class frmStudentAnalysisGraph
    Dim reportPath As String
    Dim courseSubjectTrialId As Long
    Dim dt As DataTable
#Region "...Form..."
    ''' <summary>
    ''' Runs initForm and then refreshForm; the Refresh button calls refreshForm alone to put the
    ''' inputs back to their starting state.
    ''' </summary>
    Private Sub init()
        initForm()
        refreshForm()
    End Sub
    Private Sub initForm()
        showTitleIcon(Me)
    End Sub
    ''' <summary>
    ''' Reloads every combo, selects single-assessment mode, hides the viewer and restores the Class
    ''' No / Name choice that viewGraph saved last time.
    ''' </summary>
    Private Sub refreshForm()
        initCombo()
        rbnChecked(True, rbnAssess)
        rbnChecked(False, rbnPeriAssess, rbnTerm)
        rvSudWisePerGrph.Visible = False
        ' A saved "N" means Name was chosen last; any other value, including an empty or missing
        ' setting, falls back to Class No.
        If CStr(getFormSettings(Me.Name, "SHOW_FIELD", conReg, Nothing)) = "N" Then
            rdbStudentName.Checked = True
        Else
            rdbClassNo.Checked = True
        End If
        cboCourse.Focus()
    End Sub
#End Region

#Region "...Initcombo..."
    ''' <summary>
    ''' Order matters: course is filled first because the division, subject, term and assessment
    ''' fills all read cboCourse.SelectedValue, and FillOptionCombo also reads the term and subject
    ''' values filled just before it.
    ''' </summary>
    Private Sub initCombo()
        fillCourse()
        fillDivision()
        fillSubject()
        fillTerm()
        FillOptionCombo()
    End Sub
    Private Sub fillCourse()
        ' The data source is cleared before Items.Clear, because a ComboBox raises an error when
        ' its Items collection is changed while DataSource is set.
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub
    Private Sub fillDivision()
        CboDivision.DataSource = Nothing
        CboDivision.Items.Clear()
        ' With no course chosen, the WHERE 1=2 clause matches no rows, so no divisions are loaded.
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE 1=2", CboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        Else
            ' The course id is concatenated into the clause; for example, course 3 gives
            ' "Divisions WHERE CourseID=3", sorted by SlOrder.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & cboCourse.SelectedValue, CboDivision, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Once a course is chosen, the subject values are CourseSubjectId rather than SubjectId,
    ''' because getSubjectDetails, FillOptionCombo and viewGraph all match on CourseSubjectId; the
    ''' course part comes from getCoursePartId with gcnstPart1Id.
    ''' </summary>
    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("CourseSubjectId", "SubjectName", " USACourseSubject INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE CoursePartId=" & getCoursePartId(conSchool, CLng(cboCourse.SelectedValue), gcnstPart1Id), cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Only terms that have at least one trial under an assessment of a subject in the course's
    ''' part are listed, since every join is an inner join; DISTINCT collapses the repeats from
    ''' several subjects or trials sharing a term.
    ''' </summary>
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        If cboCourse.SelectedValue = -99999L Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ucboFillBySort("DISTINCT USACourseSubjectTrial.TermId", "USATermMaster.TermName", " USATermMaster INNER JOIN ((USACoursePart INNER JOIN (USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId
                            WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ")) ", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Reloads the assessment combo for the current mode. The WHERE condition starts as "1=1" so
    ''' each optional filter can be appended with a leading And.
    ''' </summary>
    Private Sub FillOptionCombo()
        CboAssessType.DataSource = Nothing

        Dim Condition As String = "1=1"
        Dim tableName As String = ""

        ' Without a course the list is emptied in every mode and the method returns early.
        If cboCourse.SelectedValue = -99999L Then

            tableName = "USATrialMaster WHERE 1=2"
            ucboFillBySort("USATrialMaster.TrialId", "USATrialMaster.TrialName", tableName, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
            Exit Sub

        ElseIf rbnAssess.Checked = True Then

            ' The term filter is added only for a real term; the Nothing test covers a combo with
            ' no value. Example: term 2 and course 5 give "1=1 And USACourseSubjectTrial.TermId =
            ' 2 And USACoursePart.CourseId = 5" followed by the PartId filter.
            If (cboTerm.SelectedValue <> -99999L) And (cboTerm.SelectedValue <> Nothing) Then
                Condition &= " And USACourseSubjectTrial.TermId = " & cboTerm.SelectedValue
            End If
            If (cboCourse.SelectedValue <> -99999L) And (cboCourse.SelectedValue <> Nothing) Then
                Condition &= " And USACoursePart.CourseId = " & cboCourse.SelectedValue
                Condition &= " And USACoursePart.PartId = " & gcnstPart1Id
            End If
            ' Both -9999 and -99999 skip the subject filter, so with no subject picked the list
            ' covers every subject of the course part for that term.
            If (cboSubject.SelectedValue <> -9999L) And (cboSubject.SelectedValue <> -99999L) And (cboSubject.SelectedValue <> Nothing) Then
                Condition &= " And USACourseSubjectAssessment.CourseSubjectID = " & cboSubject.SelectedValue
            End If
            ' Trials are listed in TrialOrder, and DISTINCT keeps a trial shared by several
            ' subjects to one entry.
            ucboFillBySort("DISTINCT USATrialMaster.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN (USATermMaster 
                    INNER JOIN (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) 
                    INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) 
                    INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                    ON USATermMaster.TermId = USACourseSubjectTrial.TermId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId 
                    WHERE " & Condition, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubjectTrial.TrialOrder ", Nothing)
            Exit Sub

        ElseIf rbnPeriAssess.Checked = True Then

            ' Periodic mode filters the course-to-group link table B by course and term only; the
            ' subject plays no part in this list.
            If cboCourse.SelectedValue <> -99999L Then
                Condition &= " And B.CourseID = " & cboCourse.SelectedValue
            End If
            If cboTerm.SelectedValue <> -99999L Then
                Condition &= " And B.TermId = " & cboTerm.SelectedValue
            End If

            ' The GROUP BY on the group id and name collapses repeated link rows, so each periodic
            ' assessment group appears once.
            tableName = "(USAPeriodicAssessment AS A INNER JOIN USACoursePeriodicAssessment AS B ON A.PeriodicAssessmentId = B.PeriodicAssessmentId) INNER JOIN Courses ON B.CourseId = Courses.CourseID
                      where " & Condition & " GROUP BY A.PeriodicAssessmentId, A.PeriodicAssessment, A.PeriodicAssessment"
            ucboFillBySort("A.PeriodicAssessmentId", "A.PeriodicAssessment", tableName, CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "A.PeriodicAssessmentId", Nothing)
            Exit Sub
        Else
            ' Term mode needs no assessment, so the combo is loaded empty, and EnableOptionCombo
            ' hides it in this mode.
            ucboFillBySort("USAPeriodicAssessment.PeriodicAssessmentId", "USAPeriodicAssessment.PeriodicAssessment", " USAPeriodicAssessment where 1 =2 ", CboAssessType, conSchool, False, False, True, False, False, "2", "Asc", "USAPeriodicAssessment.PeriodicAssessment", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Called when a real subject is picked. It keeps the current assessment list when the subject,
    ''' term and assessment combination exists among the trials of the listed subjects; otherwise it
    ''' rebuilds the list with the new subject as a filter.
    ''' </summary>
    Private Sub existTrial()
        Dim dt As New DataTable
        Dim foundRows() As DataRow
        ' A subject list with one item or none skips the whole check, and the assessment list
        ' stays as it was.
        If cboSubject.Items.Count > 1 Then

            dt = getSubjectDetails()
            If dt.Rows.Count > 0 Then
                If cboSubject.SelectedValue <> -9999L Then
                    ' Example: subject 12, term 2 and trial 4 search the in-memory rows for
                    ' "CourseSubjectId=12 AND TermId=2 AND TrialId=4"; any match leaves the
                    ' assessment list untouched.
                    foundRows = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " AND TermId=" & cboTerm.SelectedValue & " AND TrialId=" & CboAssessType.SelectedValue)
                End If
                If foundRows.Count <= 0 Then
                    FillOptionCombo()
                End If
            Else
                ' When the listed subjects have no trial rows at all, the list is rebuilt, and
                ' with the current filters it may come back empty.
                FillOptionCombo()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collects column 0 of every subject item except -99999 into an In() list (for example, items
    ''' 12 and 15 give "In(12,15)") and returns those subjects' assessment-trial rows with term,
    ''' trial, max mark and trial id for existTrial to search.
    ''' </summary>
    Private Function getSubjectDetails() As DataTable
        Dim courseSubjectIdList As String = String.Empty
        For i As Integer = 0 To cboSubject.Items.Count - 1
            If cboSubject.Items(i)(0) <> -99999L Then
                courseSubjectIdList &= cboSubject.Items(i)(0) & ","
            End If
        Next
        ' Each id was appended with a comma after it, so the last comma is removed; for example,
        ' "12,15," becomes "12,15".
        courseSubjectIdList = courseSubjectIdList.TrimEnd(","c)
        Dim str As String = "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, TermId, TrialId, MaxMark, CourseSubjectTrialId FROM  USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId  WHERE CourseSubjectId In(" & courseSubjectIdList & ")"
        dt = getDataTable(str, conSchool, Nothing)
        Return dt
    End Function


    ''' <summary>
    ''' In the two modes that need an assessment, shows the assessment combo, its label and the
    ''' required star, and retitles the label for the mode; term mode hides all three.
    ''' </summary>
    Private Sub EnableOptionCombo()
        If rbnAssess.Checked = True Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblAssess.Text = "Assessment"
            lblAssessStar.Visible = True
        ElseIf rbnPeriAssess.Checked = True Then
            lblAssess.Visible = True
            CboAssessType.Visible = True
            lblAssess.Text = "Periodic Assessment Group"
            lblAssessStar.Visible = True
        Else
            lblAssess.Visible = False
            CboAssessType.Visible = False
            lblAssessStar.Visible = False
        End If
    End Sub

#End Region

#Region "...IsValid..."

    ''' <summary>
    ''' Checks the selections in on-screen order and stops at the first one still at -99999,
    ''' focusing that control and showing a message. The assessment combo is required only in the
    ''' two assessment modes, so term mode passes whatever it holds.
    ''' </summary>
    Private Function isValidView()
        If cboCourse.SelectedValue = -99999L Then
            cboCourse.Select()
            uMsgE("Select Course")
            Return False
        End If
        If CboDivision.SelectedValue = -99999L Then
            CboDivision.Select()
            uMsgE("Select Division")
            Return False
        End If
        If cboTerm.SelectedValue = -99999L Then
            cboTerm.Select()
            uMsgE("Select Term")
            Return False
        End If
        If cboSubject.SelectedValue = -99999L Then
            cboSubject.Select()
            uMsgE("Select Subject")
            Return False
        End If
        ' VB's And does not short-circuit, so both comparisons always run; the mode test decides
        ' which message is shown.
        If CboAssessType.SelectedValue = -99999L And rbnAssess.Checked = True Then
            uMsgE("Select Assessment")
            CboAssessType.Focus()
            Return False
        ElseIf CboAssessType.SelectedValue = -99999L And rbnPeriAssess.Checked = True Then
            uMsgE("Select Periodic Assessment Group")
            CboAssessType.Focus()
            Return False
        End If


        Return True
    End Function
#End Region

#Region "...View..."
    ''' <summary>
    ''' Saves the Class No / Name choice, runs one of three queries chosen by the mode radio button,
    ''' then either renders the chart or hides the viewer and reports that there is no data.
    ''' </summary>
    Private Sub viewGraph()
        Dim strStudentOrClaaNo As String
        strStudentOrClaaNo = CStr(getFormSettings(Me.Name, "SHOW_FIELD", conReg, Nothing))
        ' The choice is saved before the query, so it persists even when no rows come back;
        ' refreshForm reads it on the next reset.
        If rdbStudentName.Checked = True Then
            SaveFormSettings(Me.Name, "SHOW_FIELD", "N", conReg, Nothing)
        Else
            SaveFormSettings(Me.Name, "SHOW_FIELD", "C", conReg, Nothing)
        End If
        Dim dt As DataTable
        Dim StrFieldId As String
        ' The chosen display column is aliased FieldOrder, so all three queries expose the same
        ' column name whichever field is shown.
        If rdbClassNo.Checked = True Then
            StrFieldId = "Students.ClassNo as FieldOrder"
        Else
            StrFieldId = "Students.Name as FieldOrder"
        End If
        If rbnAssess.Checked = True Then
            ' Single-assessment mode returns one row per student mark for the chosen division,
            ' CourseSubjectId, trial and term within the course part; a null MarkInPer becomes 0
            ' so every listed student still has a value.
            dt = getDataTable("SELECT DISTINCT Students.ClassNo, USATrialMarkEntryDet.AdmissionNo, Students.Name," & StrFieldId & ", Students.DivisionId, USATrialMarkEntry.CourseSubjectId, USATrialMarkEntry.CourseSubjectTrialId, USATrialMarkEntryDet.Mark, IIf(USATrialMarkEntryDet.MarkInPer Is Null,0,USATrialMarkEntryDet.MarkInPer) AS MarkInPer, USATrialMaster.TrialId
            FROM USACoursePart INNER JOIN ((USATrialMaster INNER JOIN (((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
            WHERE (((Students.DivisionId)=" & CboDivision.SelectedValue & ") AND ((USATrialMarkEntry.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USATrialMaster.TrialId)=" & CboAssessType.SelectedValue & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & "))
            ORDER BY Students.ClassNo, Students.Name", conSchool, Nothing)

        ElseIf rbnPeriAssess.Checked = True Then
            ' Periodic mode sums each student's marks and maximums over the subject's assessments
            ' whose ConsiderPromotion equals the group's PromotionBased value, then rounds the
            ' percentage; for example, 36 of 50 gives Round(72) = 72, and a null result shows as
            ' 0. BarDet joins the division name and the subject short name.
            dt = getDataTable(" SELECT Students.ClassNo, Students.CourseID,  Students.Name," & StrFieldId & ", USAPeriodicAssessmentFinal.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Students.DivisionID, Divisions.Description, USAPeriodicAssessmentFinalMark.AdmissionNo, Sum(USAPeriodicAssessmentFinalMarkDet.Mark) AS MarkSum, Sum(USAPeriodicAssessmentFinalMarkDet.MaxMark) AS MaxMarkSum,IIF( Round(((MarkSum/MaxMarkSum)*100),0) IS NULL,0,Round(((MarkSum/MaxMarkSum)*100),0) ) AS MarkInPer, Divisions.Description+' '+USASubjectMaster.ShortName AS BarDet
            FROM USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMarkDet INNER JOIN USACourseSubjectAssessment ON USAPeriodicAssessmentFinalMarkDet.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON USAPeriodicAssessmentFinal.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (Divisions INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN Students ON USAPeriodicAssessmentFinalMark.AdmissionNo = Students.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) ON (USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) AND (USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId)) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
            WHERE (((USAPeriodicAssessmentFinal.TermId)= " & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ") AND Students.DivisionID=" & CboDivision.SelectedValue & "  AND ((USACourseSubjectAssessment.ConsiderPromotion)=(SELECT USAPeriodicAssessment.PromotionBased
                                      FROM USAPeriodicAssessment WHERE (((USAPeriodicAssessment.PeriodicAssessmentId)=" & CboAssessType.SelectedValue & ")))))
            GROUP BY Students.ClassNo,Students.Name,  Students.CourseID, USAPeriodicAssessmentFinal.CourseSubjectId, USACourseSubject.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Students.DivisionID, Divisions.Description, USAPeriodicAssessmentFinalMark.AdmissionNo
            HAVING (((USAPeriodicAssessmentFinal.CourseSubjectId)=" & cboSubject.SelectedValue & "))
            ORDER BY Students.ClassNo ", conSchool, Nothing)

        Else
            ' Term mode totals the final assessment marks for the chosen term. Subject and
            ' division are filtered in HAVING after grouping rather than in WHERE, and the
            ' percentage and BarDet are built the same way as in the periodic query.
            dt = getDataTable(" SELECT Students.ClassNo,Students.Name," & StrFieldId & ", Students.CourseID,  USACourseFinalOverAll.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Students.DivisionID, Divisions.Description, USACourseFinalOverAll.AdmissionNo, Sum(USACourseFinalAssessment.Mark) AS MarkSum, Sum(USACourseFinalAssessment.MaxMark) AS MaxMarkSum, IIF ( Round(((MarkSum/MaxMarkSum)*100),0) IS NULL, 0, Round(((MarkSum/MaxMarkSum)*100),0) )  AS MarkInPer, Divisions.Description+' '+USASubjectMaster.ShortName AS BarDet
            FROM USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN (((Divisions INNER JOIN (USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo) ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
            WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & "))
            GROUP BY Students.ClassNo, Students.CourseID,Students.Name, USACourseFinalOverAll.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, Students.DivisionID, Divisions.Description, USACourseFinalOverAll.AdmissionNo
            HAVING (((USACourseFinalOverAll.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((Students.DivisionID)=" & CboDivision.SelectedValue & "))
            ORDER BY Students.ClassNo ", conSchool, Nothing)
        End If

        ' An empty result hides the viewer and shows a message instead of rendering an empty
        ' chart.
        If dt.Rows.Count > 0 Then
            ' These entries go to ViewRpt together with the data set name dsStudentAnalysisGraph
            ' and the file rdlcStudentAnalysisGraph.rdlc.
            Dim Parameter As Hashtable = New Hashtable()

            Parameter.Add("StrSchool", gSchoolFirstName & " " & gSchoolSecondName)
            Parameter.Add("StrPlace", gSchoolPlace)
            Parameter.Add("StrCourse", cboCourse.Text)
            Parameter.Add("StrDivision", CboDivision.Text)
            Parameter.Add("StrSubject", cboSubject.Text)
            Parameter.Add("StrTerm", cboTerm.Text)
            ' strShowField follows the same radio choice that picked the FieldOrder column, so the
            ' two stay consistent.
            If rdbClassNo.Checked = True Then
                Parameter.Add("strShowField", "ClassNo")
            Else
                Parameter.Add("strShowField", "Name")
            End If

            If rbnAssess.Checked = True Then
                Parameter.Add("StrAnalysisCaption", "Assessment")
                Parameter.Add("AnalysisMethod", CboAssessType.Text)
            ElseIf rbnPeriAssess.Checked = True Then
                Parameter.Add("StrAnalysisCaption", "Periodic Assessment Group")
                Parameter.Add("AnalysisMethod", CboAssessType.Text)
            Else
                ' Term mode has no assessment, so both analysis entries are added as blank strings
                ' instead of being left out.
                Parameter.Add("StrAnalysisCaption", "")
                Parameter.Add("AnalysisMethod", "")
            End If

            ViewRpt(rvSudWisePerGrph, dt, "dsStudentAnalysisGraph", "rdlcStudentAnalysisGraph.rdlc", Parameter)
            rvSudWisePerGrph.Visible = True
        Else
            rvSudWisePerGrph.Visible = False
            uMsgE("No Data For Specified Condition")
        End If

    End Sub

#End Region

#Region "...Form events Handle..."

    ''' <summary>
    ''' Any exception during setup is passed to errorTrap, so the failure is reported rather than
    ''' thrown out of the Load handler.
    ''' </summary>
    Private Sub frmStudentAnalysisGraph_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            init()
            ' This is set after init, so nothing that init runs can read it.
            reportPath = Application.StartupPath & "\\Rdlc\\\\RALLEREL\\"
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' The cascade runs only while cboCourse is the active control, so index changes raised when
    ''' fillCourse rebinds the list from elsewhere, such as the Refresh button, are ignored.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboCourse" Then
                    If cboCourse.SelectedValue <> Nothing Then
                        ' The assessment list is left as it is here; it reloads when the term,
                        ' subject or mode changes.
                        fillDivision()
                        fillTerm()
                        fillSubject()
                        rvSudWisePerGrph.Visible = False
                        cboCourse.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Division has no dependent lists, so a change only hides the viewer.
    ''' </summary>
    Private Sub CboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivision.SelectedIndexChanged
        If Not IsNothing(Me.ActiveControl) Then
            If Me.ActiveControl.Name = "CboDivision" Then
                If CboDivision.SelectedValue <> Nothing Then
                    rvSudWisePerGrph.Visible = False
                    CboDivision.Focus()
                End If
            End If
        End If
        rvSudWisePerGrph.Visible = False
    End Sub

    ''' <summary>
    ''' Both branches reload the subject and assessment lists, so the assessment list is filtered by
    ''' the new term, or left unfiltered by term when -99999 is picked.
    ''' </summary>
    Private Sub cboTerm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTerm.SelectedIndexChanged
        If Not IsNothing(Me.ActiveControl) Then
            If Me.ActiveControl.Name = "cboTerm" Then
                If cboTerm.SelectedValue <> -99999L Then
                    rvSudWisePerGrph.Visible = False
                    cboTerm.Focus()
                    fillSubject()
                    FillOptionCombo()
                Else
                    fillSubject()
                    FillOptionCombo()
                End If
            End If
        End If
        rvSudWisePerGrph.Visible = False
    End Sub
    ''' <summary>
    ''' A real subject goes through existTrial, which keeps the assessment list when the combination
    ''' still exists; picking -99999 rebuilds the list without a subject filter.
    ''' </summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        If Not IsNothing(Me.ActiveControl) Then
            If Me.ActiveControl.Name = "cboSubject" Then
                If cboSubject.SelectedValue <> -99999L Then
                    rvSudWisePerGrph.Visible = False
                    existTrial()
                Else
                    FillOptionCombo()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' CheckedChanged fires for both the radio that gains the check and the one that loses it, so
    ''' each mode switch runs EnableOptionCombo and FillOptionCombo twice; the bold font marks the
    ''' active mode.
    ''' </summary>
    Private Sub rbnAssess_CheckedChanged(sender As Object, e As EventArgs) Handles rbnAssess.CheckedChanged
        Try
            If rbnAssess.Checked = True Then
                rbnAssess.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Else
                rbnAssess.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            EnableOptionCombo()
            FillOptionCombo()
            rvSudWisePerGrph.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub rbnPeriAssess_CheckedChanged(sender As Object, e As EventArgs) Handles rbnPeriAssess.CheckedChanged
        Try
            If rbnPeriAssess.Checked = True Then
                rbnPeriAssess.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Else
                rbnPeriAssess.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            EnableOptionCombo()
            FillOptionCombo()
            rvSudWisePerGrph.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub rbnTerm_CheckedChanged(sender As Object, e As EventArgs) Handles rbnTerm.CheckedChanged
        Try
            If rbnTerm.Checked = True Then
                rbnTerm.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
            Else
                rbnTerm.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
            End If
            EnableOptionCombo()
            FillOptionCombo()
            rvSudWisePerGrph.Visible = False
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub CboAssessType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboAssessType.SelectedIndexChanged
        rvSudWisePerGrph.Visible = False
    End Sub
    ''' <summary>
    ''' Validation runs first so viewGraph only sees combos that hold real selections.
    ''' </summary>
    Private Sub btnView_Click(sender As Object, e As EventArgs) Handles btnView.Click
        Try
            If isValidView() Then
                viewGraph()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    ''' <summary>
    ''' The cursor is also reset in the Catch, so a failed refresh does not leave the wait cursor
    ''' showing.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            refreshForm()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Close()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

#Region "...Key Press..."

    ''' <summary>
    ''' Enter moves focus through the inputs in screen order: course, division, term, subject, the
    ''' mode radios, the assessment combo and then View; in term mode, Enter on the radio goes
    ''' straight to View because no assessment is needed.
    ''' </summary>
    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboDivision.Focus()
        End If
    End Sub
    Private Sub CboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivision.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboTerm.Focus()
        End If
    End Sub
    Private Sub cboTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles cboTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            cboSubject.Focus()
        End If
    End Sub
    Private Sub cboSubject_KeyDown(sender As Object, e As KeyEventArgs) Handles cboSubject.KeyDown
        If e.KeyValue = Keys.Enter Then
            rbnAssess.Focus()
        End If
    End Sub
    Private Sub rbnAssess_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnAssess.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboAssessType.Focus()
        End If
    End Sub
    Private Sub rbnPeriAssess_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnPeriAssess.KeyDown
        If e.KeyValue = Keys.Enter Then
            CboAssessType.Focus()
        End If
    End Sub
    Private Sub rbnTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles rbnTerm.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub
    Private Sub CboAssessType_KeyDown(sender As Object, e As KeyEventArgs) Handles CboAssessType.KeyDown
        If e.KeyValue = Keys.Enter Then
            btnView.Focus()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Changing the display field only hides the chart; the new choice is saved and applied on the
    ''' next View.
    ''' </summary>
    Private Sub rdbClassNo_CheckedChanged(sender As Object, e As EventArgs) Handles rdbClassNo.CheckedChanged
        rvSudWisePerGrph.Visible = False
    End Sub

    Private Sub rdbStudentName_CheckedChanged(sender As Object, e As EventArgs) Handles rdbStudentName.CheckedChanged
        rvSudWisePerGrph.Visible = False
    End Sub
End Class
