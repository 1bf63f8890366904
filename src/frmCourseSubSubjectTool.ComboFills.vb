' Fills a chain of dependent combo boxes (section, course, subject, sub-subject, assessment, term,
' trial) from school-database queries, with each list filtered by the values selected above it.
' existAssesment, existTerm and existTrial run after a selection changes and check the rows from
' getSubjectDetails for the current combination. Where it still exists, the selection is kept and
' getMaxMarkSubSubjectTrial is called; where it does not, the lower combos are refilled and
' txtMaxMark is cleared. getCoursePartId stores coursePartId, which fillSubject reads, so it has
' to run before fillSubject. getTermId and getSubSubjectId put the chosen ids, or all listed ids
' joined by commas, into each combo's Tag.
Imports System.ComponentModel
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Amazon.Runtime
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Partial Public Class frmCourseSubSubjectTool
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the same kind of assessment when the subject or sub-subject changes. For example, if
    ''' the chosen CourseSubjectAssessmentId 5 has AssessmentId 2, the row with the current
    ''' CourseSubjectId, AssessmentId 2 and sub-subject is looked up; if its
    ''' CourseSubjectAssessmentId is 8, the assessment list is refilled and 8 is selected. Term and
    ''' trial are then checked against that new id.
    ''' </summary>
    Private Sub existAssesment()
        Dim dt As DataTable = New DataTable
        ' Nothing runs unless the subject combo has more than one item, so the lower combos are
        ' left unchanged when only its first entry is present.
        If cboSubject.Items.Count > 1 Then
            dt = getSubjectDetails()
            If dt.Rows.Count > 0 Then
                ' The key in cboAssessment is CourseSubjectAssessmentId, so the row is looked up
                ' first to get the underlying AssessmentId that is compared on the next line.
                Dim dr() As DataRow = dt.Select("CourseSubjectAssessmentId=" & cboAssessment.SelectedValue)
                If dr.Count > 0 Then
                    Dim Exists() As DataRow = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And AssessmentId=" & dr(0).Item("AssessmentId") & " And SubjectId=" & cboSubSubject.SelectedValue)
                    If Exists.Count > 0 Then
                        fillAssessment()
                        cboAssessment.SelectedValue = Exists(0).Item("CourseSubjectAssessmentId")
                        ' The term is checked before the trial, so a valid term with a missing
                        ' trial refills only the trial list.
                        If dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & Exists(0).Item("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue).Count > 0 Then
                            Dim Termid() As DataRow = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & Exists(0).Item("CourseSubjectAssessmentId") & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue)
                            If Termid.Count > 0 Then
                                getMaxMarkSubSubjectTrial()
                            Else
                                fillTrial()
                                uTxtClear(txtMaxMark)
                            End If
                        Else
                            ' The term is not valid for the reselected assessment, so both term
                            ' and trial lists are rebuilt from it.
                            fillTerm()
                            fillTrial()
                            uTxtClear(txtMaxMark)
                        End If
                    Else
                        ' No row pairs this assessment with the current subject and sub-subject,
                        ' so every list from the assessment down is rebuilt.
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    fillAssessment()
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after a term change: the assessment is kept as selected, and the term and then the
    ''' trial are tested against the rows for the current subject and sub-subject.
    ''' </summary>
    Private Sub existTerm()
        Dim dt As DataTable = New DataTable
        If cboSubject.Items.Count > 1 Then
            dt = getSubjectDetails()
            If dt.Rows.Count > 0 Then
                Dim dr() As DataRow = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue)
                If dr.Count > 0 Then
                    Dim Exists() As DataRow = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue)
                    If Exists.Count > 0 Then
                        getMaxMarkSubSubjectTrial()
                    Else
                        fillTrial()
                        uTxtClear(txtMaxMark)
                    End If
                Else
                    fillTerm()
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            Else
                fillTerm()
                fillTrial()
                uTxtClear(txtMaxMark)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests only the full five-key combination, so only the trial list is rebuilt when it is
    ''' missing.
    ''' </summary>
    Private Sub existTrial()
        Dim dt As DataTable = New DataTable
        If cboSubject.Items.Count > 1 Then
            dt = getSubjectDetails()
            If dt.Rows.Count > 0 Then
                Dim Exists() As DataRow = dt.Select("CourseSubjectId=" & cboSubject.SelectedValue & " And CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " And TermId=" & cboTerm.SelectedValue & " And TrialId=" & cboTrial.SelectedValue & " And SubjectId=" & cboSubSubject.SelectedValue)
                If Exists.Count > 0 Then
                    getMaxMarkSubSubjectTrial()
                Else
                    fillTrial()
                    uTxtClear(txtMaxMark)
                End If
            Else
                fillTrial()
                uTxtClear(txtMaxMark)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters: each fill reads SelectedValue of the combo filled just before it, so
    ''' reordering these calls would filter a list by a stale selection.
    ''' </summary>
    Private Sub fillCombo()
        fillSection()
        fillCourse()
        fillSubject()
        fillSubSubject()
        fillAssessment()
        fillTerm()
        fillTrial()
    End Sub

    Private Sub fillSection()
        cboSection.DataSource = Nothing
        cboSection.Items.Clear()
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
    End Sub

    Private Sub fillCourse()
        cboCourse.DataSource = Nothing
        cboCourse.Items.Clear()
        ' A selected value of -99999 is handled as "nothing chosen"; the 1=2 condition matches no
        ' row, so no courses are loaded.
        If cboSection.SelectedValue = -99999 Then
            ucboFillBySort("CourseID", "Description", "Courses WHERE 1=2" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ucboFillBySort("CourseID", "Description", "Courses WHERE SectionID=" & cboSection.SelectedValue, cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
        End If
    End Sub

    Private Sub fillSubject()
        cboSubject.DataSource = Nothing
        ' The subject combo is keyed by CourseSubjectId, not SubjectId, which is what
        ' existAssesment and the other checks compare against the CourseSubjectId column.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ' Lists only subjects of the current coursePartId that have at least one assessment
            ' with a trial that has sub-subject trial rows, and whose SubjectStatus is not 'O'.
            ' When getCoursePartId found no part, coursePartId is -1 and is used as the filter
            ' value.
            ucboFillBySort("CourseSubjectId", "SubjectName", " USACourseSubject INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId = USASubjectMaster.SubjectId WHERE CoursePartId=" & coursePartId & " " +
                                 "And CourseSubjectId IN (SELECT USACourseSubjectAssessment.CourseSubjectId" & vbCrLf +
                                 "FROM (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) AND (USASubjectMaster.SubjectStatus)<>'O'", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder")
        End If
    End Sub

    Private Sub fillSubSubject()
        cboSubSubject.DataSource = Nothing
        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster WHERE 1=2", cboSubSubject, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ' DISTINCT is needed because one sub-subject can appear under many trials of the same
            ' course subject; the list is ordered by SubSubjectOrder.
            ucboFillBySort("DISTINCT USACourseSubSubjectTrial.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster INNER JOIN ((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USASubjectMaster.SubjectId = USACourseSubSubjectTrial.SubjectId" & vbCrLf &
            "            WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & cboSubject.SelectedValue & "))", cboSubSubject, conSchool, False, False, True, False, False, "2", "Asc", "USACourseSubSubjectTrial.SubSubjectOrder")
        End If
    End Sub

    Private Sub fillAssessment()
        cboAssessment.DataSource = Nothing
        cboAssessment.Items.Clear()
        If cboSubject.SelectedValue = -99999 Then
            ucboFillBySort("USAAssessmentMaster.AssessmentId", "AssessmentShort", "USAAssessmentMaster WHERE 1=2", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ' -9999 in the sub-subject combo is handled as "all sub-subjects", so the assessment
            ' list is then limited only by the course subject.
            If cboSubSubject.SelectedValue <> -9999 Then
                ' The key is CourseSubjectAssessmentId and the text is AssessmentShort; the joins
                ' keep only assessments that have trials with sub-subject rows.
                ucboFillBySort("distinct USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", " (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
"WHERE (((USACourseSubjectAssessment.[CourseSubjectId])=" & cboSubject.SelectedValue & ")) AND (USACourseSubSubjectTrial.SubjectId=" & cboSubSubject.SelectedValue & ")", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "")
            Else
                ucboFillBySort("distinct USACourseSubjectAssessment.CourseSubjectAssessmentId", "USAAssessmentMaster.AssessmentShort", " (USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
"WHERE (((USACourseSubjectAssessment.[CourseSubjectId])=" & cboSubject.SelectedValue & "))", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "")
            End If
        End If
    End Sub
    Private Sub fillTerm()
        cboTerm.DataSource = Nothing
        cboTerm.Items.Clear()
        If cboAssessment.SelectedValue = -99999 Then
            ucboFillBySort("TermId", "TermName", "USATermMaster WHERE 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ' A specific sub-subject narrows the terms to those whose trials include it; otherwise
            ' every term with sub-subject trials under the chosen assessment is listed. Results
            ' are ordered by TermOrder.
            If (cboSubSubject.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -99999) Then
                ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId" & vbCrLf &
"WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & cboSubSubject.SelectedValue & "))", cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "TermOrder")
            Else
                ucboFillBySort("DISTINCT USATermMaster.TermId", "USATermMaster.TermName", "USATermMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId" & vbCrLf &
"WHERE (((USACourseSubjectTrial.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))", cboTerm, conSchool, True, False, False, False, False, "2", "Asc", "TermOrder")
            End If
        End If
    End Sub
    Private Sub fillTrial()
        cboTrial.DataSource = Nothing
        cboTrial.Items.Clear()
        If cboTerm.SelectedValue = -99999 Then
            ucboFillBySort("TrialId", "TrialName", "USATrialMaster WHERE 1=2", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
        Else
            ' The filter narrows in three steps: with a specific term and sub-subject, trials must
            ' match both; with -9999 as the term, the term filter is dropped; with -9999 as the
            ' sub-subject, only assessment and course subject are used.
            If (cboSubSubject.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -99999 And cboTerm.SelectedValue <> -9999) Then
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf &
"WHERE (USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubSubjectTrial.SubjectId=" & cboSubSubject.SelectedValue & " AND USACourseSubSubjectTrial.CourseSubjectId=" & cboSubject.SelectedValue & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
            ElseIf (cboSubSubject.SelectedValue <> -9999 And cboAssessment.SelectedValue <> -99999) Then
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf &
"WHERE (USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND USACourseSubSubjectTrial.SubjectId=" & cboSubSubject.SelectedValue & " AND USACourseSubSubjectTrial.CourseSubjectId=" & cboSubject.SelectedValue & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
            Else
                ucboFillBySort("DISTINCT USACourseSubjectTrial.TrialId", "USATrialMaster.TrialName", "USATrialMaster INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf &
"WHERE (USACourseSubjectTrial.CourseSubjectAssessmentId=" & cboAssessment.SelectedValue & " AND USACourseSubSubjectTrial.CourseSubjectId=" & cboSubject.SelectedValue & ")", cboTrial, conSchool, False, False, True, False, False, "2", "Asc", "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads every tool, ordered by name, into dgvTool, and replaces the shared dt field on the
    ''' way.
    ''' </summary>
    Private Sub filldgvTool()
        dt = New DataTable
        strQry = "Select ToolId,ToolName FROM USAToolMaster order by ToolName"
        dt = getDataTable(strQry, conSchool)
        dgvTool.DataSource = dt
    End Sub
    ''' <summary>
    ''' Looks up the course part for the fixed part gcnstPart1Id and the chosen course. Only the
    ''' first matching row is used. When no course is chosen, coursePartId keeps its previous value.
    ''' </summary>
    Private Sub getCoursePartId()
        If cboCourse.SelectedValue <> -99999 Then
            strQry = "Select USACoursePart.CoursePartId, USACoursePart.PartId, USACoursePart.CourseId" & vbCrLf +
                     "FROM USAPartMaster INNER JOIN USACoursePart ON USAPartMaster.PartId = USACoursePart.PartId" & vbCrLf +
                     "WHERE (((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & "))"
            dt = New DataTable
            dt = getDataTable(strQry, conSchool)
            If dt.Rows.Count > 0 Then
                coursePartId = dt.Rows(0).Item("CoursePartId")
            Else
                ' -1 is the value fillSubject embeds when the course has no such part.
                coursePartId = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes the course-subject tool grid read-only while isExistinToolMarkEntryStatus is true, and
    ''' editable otherwise.
    ''' </summary>
    Private Sub DisableControls()
        If isExistinToolMarkEntryStatus Then
            dgvCourseSubjectTool.ReadOnly = True
        ElseIf isExistinToolMarkEntryStatus = False Then
            dgvCourseSubjectTool.ReadOnly = False
        End If
    End Sub
    ''' <summary>
    ''' Sets cboTerm.Tag to -1 when the list holds no more than its first item, to the selected id
    ''' for a single term, and, when -9999 ("all") is selected, to the Id of every item from index 1
    ''' on, joined by commas.
    ''' </summary>
    Private Sub getTermId()
        cboTerm.Tag = -1
        If cboTerm.Items.Count > 1 Then
            If cboTerm.SelectedValue = -9999 Then
                ' Index 0 is skipped. With items at indexes 1 and 2 having Id 3 and 7, the first
                ' pass sets Tag to "3" and the second appends ",7", giving "3,7".
                For i = 1 To cboTerm.Items.Count - 1
                    If i = 1 Then
                        Dim drv1 As DataRowView = CType(cboTerm.Items(i), DataRowView)
                        cboTerm.Tag = drv1("Id").ToString
                    Else
                        Dim drv2 As DataRowView = CType(cboTerm.Items(i), DataRowView)
                        cboTerm.Tag += "," & drv2("Id").ToString
                    End If
                Next
            Else
                cboTerm.Tag = cboTerm.SelectedValue
            End If
        Else
            cboTerm.Tag = -1
        End If
    End Sub
    ''' <summary>
    ''' Works like getTermId for the sub-subject combo: -1 when only the first item exists, the
    ''' selected id, or the comma-joined Ids of items 1 onward when -9999 is selected.
    ''' </summary>
    Private Sub getSubSubjectId()
        cboSubSubject.Tag = -1
        If cboSubSubject.Items.Count > 1 Then
            If cboSubSubject.SelectedValue = -9999 Then
                For i = 1 To cboSubSubject.Items.Count - 1
                    If i = 1 Then
                        Dim drv1 As DataRowView = CType(cboSubSubject.Items(i), DataRowView)
                        cboSubSubject.Tag = drv1("Id").ToString
                    Else
                        Dim drv2 As DataRowView = CType(cboSubSubject.Items(i), DataRowView)
                        cboSubSubject.Tag += "," & drv2("Id").ToString
                    End If
                Next
            Else
                cboSubSubject.Tag = cboSubSubject.SelectedValue
            End If
        Else
            cboSubSubject.Tag = -1
        End If
    End Sub
    ''' <summary>
    ''' Returns the distinct sub-subject SubjectIds that have trial rows under the course subject
    ''' assessment assId; with the default of 0, the query filters on CourseSubjectAssessmentId 0.
    ''' Only assId is placed in the query.
    ''' </summary>
    Private Function getSubDetails(Optional assId As Integer = 0, Optional TermId As Integer = 0, Optional trialId As Integer = 0) As DataTable
        Dim dt As DataTable = New DataTable
        strQry = "SELECT distinct USACourseSubSubjectTrial.SubjectId" & vbCrLf +
                 "FROM USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId" & vbCrLf +
                 "WHERE ((USACourseSubjectTrial.CourseSubjectAssessmentId=" & assId & "))"
        dt = getDataTable(strQry, conSchool)
        Return dt
    End Function
End Class
