' Fills the subject combo on the student performance graph form based on which of the student,
' course and term combos hold a value other than their sentinel numbers. fillSubject empties
' cboSubject, then picks one of six join queries from those three selections and passes the chosen
' FROM/WHERE text, cboSubject and conSchool to ucboFillBySort. When no pattern matches, it still
' calls ucboFillBySort, but with a condition that returns no rows. Course-part ids come either
' from getCoursePartId1, keyed by the student's admission number, or from getCoursePartId, keyed
' by the course; both receive gcnstPart1Id.
Partial Public Class frmStudentPerformanceGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Branch order matters here. The first three branches test cboTerm against -99999, so the
    ''' later branches, which test it against -9999, only ever see term values other than -99999.
    ''' Every branch requests SubjectId with DISTINCT and orders by USACourseSubject.SlOrder with
    ''' "Asc".
    ''' </summary>
    Private Sub fillSubject()
        ' The DataSource is cleared before Items.Clear because WinForms does not let a ComboBox's
        ' Items collection be modified while a DataSource is bound. Without this line, the call
        ' below would fail on any refill after the first.
        cboSubject.DataSource = Nothing
        cboSubject.Items.Clear()
        ' Example: if cboStudent holds 1024, cboCourse holds -9999 and cboTerm holds -99999, this
        ' first branch runs and the subjects are taken from that student's course part alone.
        If cboStudent.SelectedValue <> -99999L And cboCourse.SelectedValue = -9999L And cboTerm.SelectedValue = -99999L Then
            ' The inner joins through USACourseSubjectAssessment and USACourseSubjectTrial mean
            ' that a subject is listed only if it has at least one assessment with a trial row.
            ' The course part is looked up from the student's admission number, and the admission
            ' number is also matched directly.
            ucboFillBySort("DISTINCT  USACourseSubject.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster " _
                           & "INNER JOIN ((((" & _
                            "Students " & _
                           "INNER JOIN USACoursePart " & _
                           "ON Students.CourseID = USACoursePart.CourseId) " & _
                           "INNER JOIN USACourseSubject " & _
                           "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                           "INNER JOIN USACourseSubjectAssessment " & _
                           "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                           "INNER JOIN USACourseSubjectTrial " & _
                           "ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
                           "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
                           "WHERE USACoursePart.CoursePartId=" & getCoursePartId1(conSchool, CLng(cboStudent.SelectedValue), gcnstPart1Id) & " AND Students.AdmissionNo=" & cboStudent.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        ElseIf cboCourse.SelectedValue <> -9999L And cboStudent.SelectedValue = -99999L And cboTerm.SelectedValue = -99999L Then
            ' Course only: this query joins just Courses, USACoursePart and USACourseSubject, so
            ' subjects without assessments or trials still appear. The part is matched by PartId=1
            ' instead of a looked-up CoursePartId.
            ucboFillBySort("DISTINCT USACourseSubject.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster " _
               & "INNER JOIN ((Courses " & _
               "INNER JOIN USACoursePart " & _
               "ON Courses.CourseId = USACoursePart.CourseId) " & _
               "INNER JOIN USACourseSubject " & _
               "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
               "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
               "WHERE Courses.CourseID=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=1", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)

        ElseIf cboCourse.SelectedValue <> -9999L And cboStudent.SelectedValue <> -99999L And cboTerm.SelectedValue = -99999L Then
            ' A student is selected here, but the WHERE clause filters only on the course and its
            ' looked-up course part, so every student in that course can match. DISTINCT collapses
            ' the repeated subject rows this produces.
            ucboFillBySort("DISTINCT  USACourseSubject.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster " _
               & "INNER JOIN ((((" & _
                "Students " & _
               "INNER JOIN USACoursePart " & _
               "ON Students.CourseID = USACoursePart.CourseId) " & _
               "INNER JOIN USACourseSubject " & _
               "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
               "INNER JOIN USACourseSubjectAssessment " & _
               "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
               "INNER JOIN USACourseSubjectTrial " & _
               "ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
               "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
               "WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.CoursePartId=" & getCoursePartId(conSchool, CLng(cboCourse.SelectedValue), gcnstPart1Id), cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        ElseIf cboStudent.SelectedValue <> -99999L And cboCourse.SelectedValue = -9999L And cboTerm.SelectedValue <> -9999L Then
            ' Student and term: the TermId condition applies to USACourseSubjectTrial rows, so
            ' only subjects with a trial in the chosen term remain. The course part again comes
            ' from the student through getCoursePartId1.
            ucboFillBySort("DISTINCT USACourseSubject.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster " _
              & "INNER JOIN ((((" & _
                "Students " & _
              "INNER JOIN USACoursePart " & _
              "On Students.CourseID = USACoursePart.CourseId) " & _
              "INNER JOIN USACourseSubject " & _
              "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
              "INNER JOIN USACourseSubjectAssessment " & _
              "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
              "INNER JOIN USACourseSubjectTrial " & _
              "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
              "On USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
              "WHERE USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And Students.AdmissionNo=" & cboStudent.SelectedValue & "AND USACoursePart.CoursePartId=" & getCoursePartId1(conSchool, CLng(cboStudent.SelectedValue), gcnstPart1Id), cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)

        ElseIf cboCourse.SelectedValue <> -9999L And cboStudent.SelectedValue = -99999L And cboTerm.SelectedValue <> -9999L Then
            ' Course and term: the course joins are parenthesised first and the assessment and
            ' trial tables are joined afterwards, so the term can filter
            ' USACourseSubjectTrial.TermId. The part is still matched by PartId=1.
            ucboFillBySort("DISTINCT USACourseSubject.SubjectId", "USASubjectMaster.SubjectName", "  ((USASubjectMaster " _
                   & "INNER JOIN ((Courses " & _
                   "INNER JOIN USACoursePart " & _
                   "ON Courses.CourseId = USACoursePart.CourseId) " & _
                   "INNER JOIN USACourseSubject " & _
                   "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                   "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) " & _
                   "INNER JOIN USACourseSubjectAssessment " & _
                   "ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                   "INNER JOIN USACourseSubjectTrial " & _
                   "ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId " & _
                   "WHERE Courses.CourseID=" & cboCourse.SelectedValue & " AND USACoursePart.PartId=1 AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        ElseIf cboCourse.SelectedValue <> -9999L And cboStudent.SelectedValue <> -99999L And cboTerm.SelectedValue <> -9999L Then
            ' All three are chosen, but the student takes no part in the WHERE clause. The result
            ' depends on the course, the CoursePartId from getCoursePartId, and the term on the
            ' trial rows.
            ucboFillBySort("DISTINCT USACourseSubject.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster " _
                   & "INNER JOIN ((((" & _
                    "Students " & _
                   "INNER JOIN USACoursePart " & _
                   "On Students.CourseID = USACoursePart.CourseId) " & _
                   "INNER JOIN USACourseSubject " & _
                   "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                   "INNER JOIN USACourseSubjectAssessment " & _
                   "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                   "INNER JOIN USACourseSubjectTrial " & _
                   "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
                   "On USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
                   "WHERE USACoursePart.CoursePartId=" & getCoursePartId(conSchool, CLng(cboCourse.SelectedValue), gcnstPart1Id) & " And USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " And USACoursePart.CourseId=" & cboCourse.SelectedValue, cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        Else
            ' This branch is reached, for example, when cboStudent holds -99999 and cboCourse
            ' holds -9999, or when cboTerm holds exactly -9999. WHERE 1=2 matches nothing, so
            ' cboSubject is filled through the same call path but ends up with no subjects.
            ucboFillBySort("DISTINCT USACourseSubject.SubjectId", "USASubjectMaster.SubjectName", " USASubjectMaster " _
                           & "INNER JOIN ((((" & _
                            "Students " & _
                           "INNER JOIN USACoursePart " & _
                           "On Students.CourseID = USACoursePart.CourseId) " & _
                           "INNER JOIN USACourseSubject " & _
                           "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " & _
                           "INNER JOIN USACourseSubjectAssessment " & _
                           "On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " & _
                           "INNER JOIN USACourseSubjectTrial " & _
                           "On USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " & _
                           "On USASubjectMaster.SubjectId = USACourseSubject.SubjectId " & _
                           "WHERE 1=2", cboSubject, conSchool, True, False, False, False, False, "2", "Asc", "USACourseSubject.SlOrder", Nothing)
        End If
    End Sub
End Class
