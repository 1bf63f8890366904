Imports System.Data.OleDb
''' <summary>
''' Generate points to set division (MainMenu's
''' mnuGeneratePointsToSetDivision opens it): each student's points for a term, the sum of the
''' GradePoint of the term grades (USACourseFinalTerm.TermGradeId) over the subjects that count for
''' promotion, highest first, so that divisions can be set from them.
''' </summary>
Public Class frmGenaratePoints

    Private Sub frmGenaratePoints_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            showTitleIcon(Me)
            ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "CourseOrder")
            ucboFillBySort("TermId", "TermName", "USATermMaster", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        Try
            If selId(cboCourse) <= 0 Then
                uMsgE("Select Course") : cboCourse.Focus() : Exit Sub
            ElseIf selId(cboTerm) <= 0 Then
                uMsgE("Select Term") : cboTerm.Focus() : Exit Sub
            End If
            Dim cmd As New OleDbCommand("SELECT Students.AdmissionNo, Students.Name, Sum(USAGradeMaster.GradePoint) AS Points
                FROM ((Students INNER JOIN USACourseFinalOverAll ON Students.AdmissionNo = USACourseFinalOverAll.AdmissionNo) INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USAGradeMaster ON USACourseFinalTerm.TermGradeId = USAGradeMaster.GradeId
                WHERE Students.CourseID=? AND USACourseFinalTerm.TermId=? AND USACourseFinalOverAll.CourseSubjectId In (SELECT CourseSubjectId FROM USACourseSubjectAssessment WHERE ConsiderPromotion='Y')
                GROUP BY Students.AdmissionNo, Students.Name ORDER BY Sum(USAGradeMaster.GradePoint) DESC, Students.Name", conSchool)
            cmd.Parameters.AddWithValue("@CourseID", selId(cboCourse))
            cmd.Parameters.AddWithValue("@TermId", selId(cboTerm))
            Dim dt As New DataTable
            Dim da As New OleDbDataAdapter(cmd)
            da.Fill(dt)
            dgvPoints.DataSource = dt
            If dt.Rows.Count = 0 Then uMsgE("No Data For Specified Condition")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>The id a list shows, 0 while it is empty or being filled.</summary>
    Private Function selId(ByVal cbo As ComboBox) As Long
        If cbo.SelectedValue Is Nothing OrElse TypeOf cbo.SelectedValue Is DataRowView Then Return 0
        Return CLng(cbo.SelectedValue)
    End Function
End Class
