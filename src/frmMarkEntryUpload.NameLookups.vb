' Looks up single values for mark entry from the school database: maximum marks, subject, term,
' trial and division names, and course-part settings. Each method builds SQL from the selected
' combo values and ids such as courseSubid, SubSubjectId, optSubId, divisionId and courseid, runs
' it through getDataTable on conSchool, and copies one column of the first row into a field. Those
' ids and selections must be set before calling. All but getPartId share the dt table.
Imports System.Data.OleDb

Partial Public Class frmMarkEntryUpload
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds getPartId's result apart from the shared dt, which every other lookup here overwrites.
    ''' </summary>
    Dim dtPart As DataTable

    Private Sub getMaxMark()
        Dim str As String = "Select MaxMark  FROM USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
        WHERE USACourseSubjectAssessment.AssessmentId =" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue & " AND USACourseSubjectAssessment.CourseSubjectId = " & courseSubid
        ' With no row for this assessment, term, trial and course subject, maxMark keeps its
        ' earlier value; only the first row's MaxMark is used.
        dt = getDataTable(str, conSchool)
        If dt.Rows.Count > 0 Then
            maxMark = dt.Rows(0)("MaxMark")
        End If
    End Sub
    ''' <summary>
    ''' Writes MaxScore into the same maxMark field that getMaxMark fills, so whichever of the two
    ''' runs last decides the value. The joins narrow the result to SubSubjectId's row under the
    ''' selected term, trial and assessment.
    ''' </summary>
    Private Sub getSubSubjectMaxMark()
        Dim str As String = "SELECT USACourseSubSubjectTrial.MaxScore
FROM USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId
WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & SubSubjectId & "))"
        dt = getDataTable(str, conSchool)
        If dt.Rows.Count > 0 Then
            maxMark = dt.Rows(0)("MaxScore")
        End If
    End Sub
    Private Sub getSubName()
        ' Joins from the trial through the assessment and course subject to the subject master to
        ' reach the subject's name. subName stays unchanged when no row matches.
        Dim str As String = "Select USASubjectMaster.SubjectName FROM USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
        Where USACourseSubjectAssessment.AssessmentId =" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue & " AND USACourseSubjectAssessment.CourseSubjectId = " & courseSubid
        dt = getDataTable(str, conSchool)
        If dt.Rows.Count > 0 Then
            subName = dt.Rows(0)("SubjectName")
        End If
    End Sub
    Private Sub getOptSubName()
        ' Reads the name straight from the subject master by optSubId, with no course or trial
        ' filter.
        Dim str As String = "SELECT USASubjectMaster.SubjectName 
FROM USASubjectMaster Where USASubjectMaster.SubjectId = " & optSubId
        dt = getDataTable(str, conSchool)
        If dt.Rows.Count > 0 Then
            optsubname = dt.Rows(0)("SubjectName")
        End If
    End Sub
    Private Sub getSubSubjectName()
        ' Same lookup as getOptSubName but keyed by SubSubjectId. subSubjectName keeps its old
        ' value when no row matches.
        Dim str As String = "SELECT USASubjectMaster.SubjectName 
FROM USASubjectMaster Where USASubjectMaster.SubjectId = " & SubSubjectId
        dt = getDataTable(str, conSchool)
        If dt.Rows.Count > 0 Then
            subSubjectName = dt.Rows(0)("SubjectName")
        End If
    End Sub
    Private Sub getTermName()
        Dim str As String = "SELECT USATermMaster.TermName
        FROM USATermMaster
        WHERE (((USATermMaster.TermId)= " & cboTerm.SelectedValue & "))"
        dt = getDataTable(str, conSchool)
        ' There is no row-count check here, so a TermId with no master row leaves dt empty and
        ' Rows(0) throws.
        termName = dt.Rows(0)("TermName")
    End Sub
    Private Sub getAssessmentName()
        Dim str As String = "SELECT USATrialMaster.TrialName
        FROM USATrialMaster
        WHERE (((USATrialMaster.TrialId)= " & cboTrial.SelectedValue & "))"
        dt = getDataTable(str, conSchool)
        ' Stores the selected trial's TrialName into assessmentName.
        assessmentName = dt.Rows(0)("TrialName")
    End Sub
    Private Sub getDivName()
        Dim str As String = "SELECT Divisions.Description
                                FROM Divisions
                               WHERE (((Divisions.DivisionID)=" & divisionId & "))"
        dt = getDataTable(str, conSchool)
        ' As with the term and trial lookups, an unmatched divisionId makes Rows(0) throw.
        divName = dt.Rows(0)("Description")
    End Sub

    Private Sub getPartId(Optional tranObj As OleDbTransaction = Nothing)
        ' The outputs are reset first. A part that isn't found for this course then leaves Tag
        ' empty, gradeTypeId -1 and entryMethod empty, rather than values from a previous part.
        cboPart.Tag = ""
        gradeTypeId = -1
        entryMethod = String.Empty
        Dim str As String = "Select PartId,GradeTypeId,EntryMethod FROM USACoursePart WHERE   USACoursePart.PartId=" & cboPart.SelectedValue _
            & " AND USACoursePart.CourseId =" & courseid
        ' tranObj is passed on so this lookup can share a caller's open transaction.
        dtPart = getDataTable(str, conSchool, tranObj)
        If dtPart.Rows.Count > 0 Then
            cboPart.Tag = dtPart.Rows(0)("PartId")
            gradeTypeId = dtPart.Rows(0)("GradeTypeId")
            entryMethod = dtPart.Rows(0)("EntryMethod")
        End If
    End Sub

End Class
