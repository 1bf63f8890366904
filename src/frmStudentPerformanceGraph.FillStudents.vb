' Refills the student combo from the course and division choices and stores the chosen subject's
' Id, or a list of Ids, in the subject combo's Tag. A value of -9999 means no single choice: it
' widens the student query, or for subjects collects every listed Id.
Partial Public Class frmStudentPerformanceGraph
    Inherits System.Windows.Forms.Form

#Region "ComboFilling "


    Private Sub fillStudents()

        Me.cboStudent.DataSource = Nothing
        ' Both set: students of that course and division whose TerminationStatus is 0.
        If Me.CboDivision.SelectedValue <> -9999L And Me.cboCourse.SelectedValue <> -9999L Then
            Call ucboFillBySort("AdmissionNo", "Name", "  Students WHERE(CourseID =" & Me.cboCourse.SelectedValue & ") AND (DivisionID = " & Me.CboDivision.SelectedValue & ") AND TerminationStatus=0", Me.cboStudent, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf Me.cboCourse.SelectedValue <> -9999L And Me.CboDivision.SelectedValue = -9999L Then
            Call ucboFillBySort("AdmissionNo", "Name", "  Students WHERE(CourseID =" & Me.cboCourse.SelectedValue & ") AND TerminationStatus=0 ", Me.cboStudent, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        ElseIf Me.cboCourse.SelectedValue = -9999L And Me.CboDivision.SelectedValue = -9999L Then
            ' Neither set: every active student whose division is joined to their course.
            Call ucboFillBySort("AdmissionNo", "Name", "Courses INNER JOIN (Divisions INNER JOIN Students ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID)) ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Students.CourseID) AND (Courses.CourseID = Divisions.CourseID) Where Divisions.DivisionID Is Not Null AND TerminationStatus=0", Me.cboStudent, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' A division without a course: the always-false WHERE leaves the list empty.
            Call ucboFillBySort("AdmissionNo", "Name", "Students WHERE 1=2", Me.cboStudent, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        End If

    End Sub
    Private Sub getSubjectId()
        Me.cboSubject.Tag = ""
        If Me.cboSubject.SelectedValue = -9999L Then
            ' Index 0 is skipped; with Ids 4, 7, 9 at indexes 1 to 3, the Tag becomes "4, 7, 9".
            For i As Integer = 1 To Me.cboSubject.Items.Count - 1
                If i = 1 Then
                    Dim row As DataRowView = CType(Me.cboSubject.Items(i), DataRowView)
                    Me.cboSubject.Tag = row("Id").ToString
                Else
                    Dim row As DataRowView = CType(Me.cboSubject.Items(i), DataRowView)
                    Me.cboSubject.Tag += ", " + row("Id").ToString
                End If

            Next
        ElseIf Me.cboSubject.SelectedValue = -9998L Then
            ' -9998 takes the form's customCourseId instead of a list Id.
            Me.cboSubject.Tag = Me.customCourseId
        Else
            Me.cboSubject.Tag = Me.cboSubject.SelectedValue
        End If

    End Sub

#End Region
End Class
